' Decides whether the tool may run, either by checking a floating license out through the shared
' ETDeclarations.etGlo object or by matching a value read with ETS_ReadCfg against the serial
' number of the drive that holds the common application data folder. The OnakaLi family fills in
' etGlo's settings and returns an integer array, which proveriEdno or proveriDve then compare with
' dd. dd is rebuilt by ednoDveDic on every OnakaLi call, so a check only makes sense after one of
' those calls. The local check builds keys by concatenating table values through ETS_Bul and
' passes them to Japon.
Imports ESRI.ArcGIS.Geodatabase
Imports System.Windows.Forms
Imports System.Management
Imports ESRI.ArcGIS.Geometry
Imports System.Collections.Generic
Module ET_GeometrySupportCaltavan    
    Public Const seses1 As String = "1DAB68CD0AF54C08327A132C015B8F2B4D6DB0B9540B26BBC9E8D2CCB85B1BF93BADFC79FAB8C369360D204DA525FC835294955E0935DED2055D5DEE6BB5F160"
    Public Const seses2 As String = "8414DEC5D02C11875C8D8FCBF323B7D8D9B7B4464A8718B7CA80514C237A2EF8"
    Public Const seses3 As String = "DD5F69B1FB85C7291C6CAE4541FA8451EA74272A84D3539FA268E91BD10060E098BC4C8E39D3298A76E64CBFFFA41B059E32F1C8C72D675E755D9F0FE161F81347A89694A8220EF6E163C9A2C343B7D4"
    ''' <summary>
    ''' Filled only by ednoDveDic through the OnakaLi functions, and read by proveriEdno and
    ''' proveriDve; it stays Nothing until one of those functions has run.
    ''' </summary>
    Friend dd As Dictionary(Of Integer, Integer)

    ''' <summary>
    ''' Only floating mode does real work; otherwise the result is True at once. A failed checkout
    ''' writes sMes and returns False. An exception returns False and leaves sMes as it was.
    ''' </summary>
    Friend Function ET_CheckWizR(ByRef sMes As String, Optional ByVal pSecFC As IFeatureClass = Nothing) As Boolean
        Try
            Dim sPort, sLicSv As String
            If ETDeclarations.bFloating = True Then
                sPort = ET_ReadSetting("TCP_Port")
                sLicSv = ET_ReadSetting("License_Server")
                ' A missing or non-numeric port setting falls back to 39560 here, whereas OnakaLi
                ' gives up in the same case.
                If Not IsNumeric(sPort) Then
                    sPort = "39560"
                End If
                If proveriEdno(OnakaLiPluva("ET Surface", "7.0", sLicSv, CInt(sPort))) Then
                    Return True
                Else
                    sMes = "Could not check a license out!"
                    Return False
                End If
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Builds a message one character at a time: "e" gives "expired", "pu" gives "please upgrade",
    ''' "u" gives "unregistered", and any other input gives an empty string.
    ''' </summary>
    Private Function cilM(ByVal sSta As String) As String
        Dim s As String = ""
        Select Case sSta
            Case "e"
                s += "e"
                s += "x"
                s += "p"
                s += "i"
                s += "r"
                s += "e"
                s += "d"
            Case "pu"
                s += "p"
                s += "l"
                s += "e"
                s += "a"
                s += "s"
                s += "e"
                s += " "
                s += "u"
                s += "p"
                s += "g"
                s += "r"
                s += "a"
                s += "d"
                s += "e"
            Case "u"
                s += "u"
                s += "n"
                s += "r"
                s += "e"
                s += "g"
                s += "i"
                s += "s"
                s += "t"
                s += "e"
                s += "r"
                s += "e"
                s += "d"
        End Select
        Return s
    End Function
    ''' <summary>
    ''' Only the first two characters of d are used, so a full path like "C:\Data" asks WMI for the
    ''' Win32_LogicalDisk with DeviceID "C:".
    ''' </summary>
    Friend Function ET_GetTvurdID(ByVal d As String) As String
        Try
            Dim lvid, ln As String
            lvid = "win32_logicaldisk.deviceid=" + Chr(34) + Microsoft.VisualBasic.Left(d, 2) + Chr(34)
            Dim di As New ManagementObject(lvid)
            di.Get()
            ln = di("VolumeSerialNumber").ToString
            ' The hex serial is parsed as a signed 32-bit value and returned in decimal:
            ' "0000001A" gives "26", and "FFFFFFFF" gives "-1". Any failure, such as an unknown
            ' drive or a WMI error, gives "0".
            Return System.Convert.ToInt32(ln, 16).ToString
        Catch ex As System.Exception
            Return "0"
        End Try
    End Function

    ''' <summary>
    ''' Refreshes dd, passes the two counts to etGlo through s3 and s4, and returns whatever etGlo
    ''' builds in s2. proveriDve is meant for that array, since it reads indexes 10 to 16. On an
    ''' exception the result is 21 zeros.
    ''' </summary>
    Friend Function OnakaLiOshte(ByVal iMoje As Integer, ByVal iNum As Integer) As Integer()
        Dim ddd(20) As Integer
        Try
            dd = ednoDveDic()
            If ETDeclarations.etGlo Is Nothing Then ETDeclarations.etGlo = New ETSCommonApp.ETGuse
            ETDeclarations.etGlo.s3 = iMoje
            ETDeclarations.etGlo.s4 = iNum
            Return ETDeclarations.etGlo.s2
        Catch ex As Exception
            Return ddd
        End Try
    End Function
    ''' <summary>
    ''' In floating mode this gives the server settings to etGlo and returns s1 for proveriEdno.
    ''' Otherwise it sets s3 and s4 to 1 before reading s1.
    ''' </summary>
    Friend Function OnakaLi() As Integer()
        Dim ddd(20) As Integer
        Try
            dd = ednoDveDic()
            If ETDeclarations.etGlo Is Nothing Then ETDeclarations.etGlo = New ETSCommonApp.ETGuse
            If ETDeclarations.bFloating = True Then
                Dim sPort, sLicSv As String
                sPort = ET_ReadSetting("TCP_Port")
                sLicSv = ET_ReadSetting("License_Server")
                ' A bad port returns 21 zeros rather than defaulting. All-zero input never passes
                ' proveriEdno, because the fixed dd entries it compares against are all non-zero.
                If Not IsNumeric(sPort) Then
                    Return ddd
                End If
                ETDeclarations.etGlo.s5 = "ET Surface"
                ETDeclarations.etGlo.s6 = "7.0"
                ETDeclarations.etGlo.s7 = sLicSv
                ETDeclarations.etGlo.s8 = CInt(sPort)
            Else
                ETDeclarations.etGlo.s3 = 1
                ETDeclarations.etGlo.s4 = 1
            End If
            Return ETDeclarations.etGlo.s1
        Catch ex As Exception
            Return ddd
        End Try
    End Function
    ''' <summary>
    ''' Floating mode behaves like ET_CheckWizR. Otherwise the stored config text must match the
    ''' volume serial of the drive that holds CommonApplicationData.
    ''' </summary>
    Friend Function TakaLiE() As Boolean
        Dim bRet As Boolean = False
        Try
            Dim sVolID, sPath, sE, sCRet, sx As String
            If ETDeclarations.bFloating = True Then
                Dim sPort, sLicSv As String
                sPort = ET_ReadSetting("TCP_Port")
                sLicSv = ET_ReadSetting("License_Server")
                If Not IsNumeric(sPort) Then
                    sPort = "39560"
                End If
                If proveriEdno(OnakaLiPluva("ET Surface", "7.0", sLicSv, CInt(sPort))) Then
                    Return True
                Else
                    Return False
                End If
            End If
            sPath = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
            sVolID = ET_GetTvurdID(Microsoft.VisualBasic.Left(sPath, 2))
            sx = ""
            sE = ""
            ' ETS_ReadCfg returns "xxx" when it has no usable config, and that is treated as a
            ' failure before any comparison is made.
            sCRet = ETS_ReadCfg(sx, sE)
            If sCRet = "xxx" Then
                bRet = False
            ElseIf ET_GetCur(sVolID, "uvw", 70) <> ET_GetCur2(sCRet, "abc", "uvw", 70) Then
                bRet = False
            Else
                bRet = True
            End If
            Return bRet
        Catch ex As System.Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds a Japon from the key string that ETS_Bul makes for sExtent and v, then returns Scrii
    ''' applied to d. Any exception gives the fixed text "xyz".
    ''' </summary>
    Friend Function ET_GetCur(ByVal d As String, ByVal sExtent As String, ByVal v As Integer) As String
        Try
            Dim ns As New Japon(ETS_Bul(sExtent, v))
            Return ns.Scrii(d)
        Catch ex As Exception
            Return "xyz"
        End Try
    End Function
    ''' <summary>
    ''' Runs d through Otcrii with the first key, then through Scrii with the second key, so the
    ''' result can be compared with ET_GetCur(…, sExtent2, v).
    ''' </summary>
    Friend Function ET_GetCur2(ByVal d As String, ByVal sExtent As String, ByVal sExtent2 As String, ByVal v As Integer) As String
        Try
            Dim ns As New Japon(ETS_Bul(sExtent, v))
            Dim lp As String
            lp = ns.Otcrii(d)
            ns = New Japon(ETS_Bul(sExtent2, v))
            Return ns.Scrii(lp)
        Catch ex As Exception
            Return "xyz"
        End Try
    End Function
    ''' <summary>
    ''' Builds a digit string by walking the seven keys of the selected ordering dictionary and
    ''' appending the decimal text of the table value for each key. Only the keys of the ordering
    ''' dictionary are used, never its values. An unknown sExtent gives an empty dictionary and so
    ''' an empty string.
    ''' </summary>
    Friend Function ETS_Bul(ByVal sExtent As String, ByVal v As Integer) As String
        Try
            Dim iPos As Integer
            Dim Ch As Integer
            Dim dic As New Dictionary(Of Integer, Integer)
            Select Case sExtent
                Case "xyz"
                    ETS_GetPopDic(dic)
                Case "abc"
                    ETS_GetPopDicA(dic)
                Case "uvw"
                    ETS_GetPopDicU(dic)
                Case "ijk"
                    ETS_GetPopDicI(dic)
            End Select
            Dim s As String = ""
            For Each key As Integer In dic.Keys
                iPos = key
                ' v = 63 reuses the 70 table. For any other unlisted v, Ch keeps its previous
                ' value (0 at first), so the same digits are repeated.
                Select Case v
                    Case 50
                        Ch = ETS_GetPix50(iPos)
                    Case 60
                        Ch = ETS_GetPix60(iPos)
                    Case 61
                        Ch = ETS_GetPix61(iPos)
                    Case 62
                        Ch = ETS_GetPix62(iPos)
                    Case 63
                        Ch = ETS_GetPix70(iPos)
                    Case 70
                        Ch = ETS_GetPix70(iPos)
                End Select
                s += Ch.ToString
            Next
            Return s
        Catch ex As Exception
            ' A key missing from a table throws KeyNotFoundException, which lands here and gives
            ' an empty key string.
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Each ordering dictionary has seven distinct keys, all between 1 and 13, so every lookup in
    ''' the 13-entry tables succeeds. A repeated key would make Add throw.
    ''' </summary>
    Friend Sub ETS_GetPopDic(ByRef dic As Dictionary(Of Integer, Integer))
        dic.Add(3, 2)
        dic.Add(11, 14)
        dic.Add(7, 13)
        dic.Add(9, 0)
        dic.Add(2, 2)
        dic.Add(8, 8)
        dic.Add(5, 16)
    End Sub
    Friend Sub ETS_GetPopDicA(ByRef dic As Dictionary(Of Integer, Integer))
        dic.Add(6, 2)
        dic.Add(13, 14)
        dic.Add(1, 13)
        dic.Add(12, 0)
        dic.Add(3, 2)
        dic.Add(4, 8)
        dic.Add(9, 16)
    End Sub
    Friend Sub ETS_GetPopDicI(ByRef dic As Dictionary(Of Integer, Integer))
        dic.Add(12, 2)
        dic.Add(2, 14)
        dic.Add(13, 13)
        dic.Add(5, 0)
        dic.Add(4, 2)
        dic.Add(6, 8)
        dic.Add(7, 16)
    End Sub
    Friend Sub ETS_GetPopDicU(ByRef dic As Dictionary(Of Integer, Integer))
        dic.Add(6, 2)
        dic.Add(4, 14)
        dic.Add(3, 13)
        dic.Add(9, 0)
        dic.Add(11, 2)
        dic.Add(13, 8)
        dic.Add(2, 16)
    End Sub
    ''' <summary>
    ''' Builds a new table on every call. Keys outside 1 to 13 throw KeyNotFoundException to the
    ''' caller.
    ''' </summary>
    Friend Function ETS_GetPix70(ByVal s As Integer) As Integer
        Dim dic As Dictionary(Of Integer, Integer) = ETS_Dic70()
        Return dic(s)
    End Function
    Friend Function ETS_GetPix62(ByVal s As Integer) As Integer
        Dim dic As Dictionary(Of Integer, Integer) = ETS_Dic62()
        Return dic(s)
    End Function
    Friend Function ETS_GetPix60(ByVal s As Integer) As Integer
        Dim dic As Dictionary(Of Integer, Integer) = ETS_Dic60()
        Return dic(s)
    End Function
    Friend Function ETS_GetPix61(ByVal s As Integer) As Integer
        Dim dic As Dictionary(Of Integer, Integer) = ETS_Dic61()
        Return dic(s)
    End Function
    Friend Function ETS_GetPix50(ByVal s As Integer) As Integer
        Dim dic As Dictionary(Of Integer, Integer) = ETS_Dic50()
        Return dic(s)
    End Function
    ''' <summary>
    ''' Each of the five tables maps the keys 1 to 13 to the fixed integers that ETS_Bul turns into
    ''' key text.
    ''' </summary>
    Friend Function ETS_Dic70() As Dictionary(Of Integer, Integer)
        Dim dic As New Dictionary(Of Integer, Integer)
        dic.Add(1, 389473093)
        dic.Add(2, 25730)
        dic.Add(3, 8374609)
        dic.Add(4, 112233)
        dic.Add(5, 445678)
        dic.Add(6, 768912)
        dic.Add(7, 54678)
        dic.Add(8, 444)
        dic.Add(9, 12879)
        dic.Add(10, 3324569)
        dic.Add(11, 5456)
        dic.Add(12, 891208)
        dic.Add(13, 90317)
        Return dic
    End Function
    Friend Function ETS_Dic62() As Dictionary(Of Integer, Integer)
        Dim dic As New Dictionary(Of Integer, Integer)
        dic.Add(1, 648959032)
        dic.Add(2, 338450)
        dic.Add(3, 9327435)
        dic.Add(4, 129347)
        dic.Add(5, 32209)
        dic.Add(6, 443927)
        dic.Add(7, 22947654)
        dic.Add(8, 4923947)
        dic.Add(9, 484)
        dic.Add(10, 38467)
        dic.Add(11, 338436)
        dic.Add(12, 4938)
        dic.Add(13, 33736)
        Return dic
    End Function
    Friend Function ETS_Dic61() As Dictionary(Of Integer, Integer)
        Dim dic As New Dictionary(Of Integer, Integer)
        dic.Add(1, 38836290)
        dic.Add(2, 48736893)
        dic.Add(3, 339074602)
        dic.Add(4, 292389737)
        dic.Add(5, 2234)
        dic.Add(6, 5670)
        dic.Add(7, 22234)
        dic.Add(8, 56723325)
        dic.Add(9, 3232454)
        dic.Add(10, 5632)
        dic.Add(11, 23269)
        dic.Add(12, 2234)
        dic.Add(13, 32398864)
        Return dic
    End Function
    Friend Function ETS_Dic60() As Dictionary(Of Integer, Integer)
        Dim dic As New Dictionary(Of Integer, Integer)
        dic.Add(1, 678588987)
        dic.Add(2, 448237)
        dic.Add(3, 227374)
        dic.Add(4, 1111)
        dic.Add(5, 346729210)
        dic.Add(6, 8888)
        dic.Add(7, 663528278)
        dic.Add(8, 3938311)
        dic.Add(9, 2299363)
        dic.Add(10, 777)
        dic.Add(11, 55278909)
        dic.Add(12, 886726)
        dic.Add(13, 8826736)
        Return dic
    End Function
    Friend Function ETS_Dic50() As Dictionary(Of Integer, Integer)
        Dim dic As New Dictionary(Of Integer, Integer)
        dic.Add(1, 3453248)
        dic.Add(2, 445)
        dic.Add(3, 46834561)
        dic.Add(4, 554433)
        dic.Add(5, 998762)
        dic.Add(6, 77)
        dic.Add(7, 559236)
        dic.Add(8, 48237348)
        dic.Add(9, 4463920)
        dic.Add(10, 99376)
        dic.Add(11, 449939)
        dic.Add(12, 4493878)
        dic.Add(13, 48347368)
        Return dic
    End Function
    Friend Function ET_GetOdic41() As List(Of String)
        Dim li As List(Of String) = New List(Of String)
        Return li
    End Function
    ''' <summary>
    ''' Returns two fixed hex strings in the order they are added, while ET_GetOdic41 returns an
    ''' empty list.
    ''' </summary>
    Friend Function ET_GetOdic40() As List(Of String)
        Dim li As List(Of String) = New List(Of String)
        li.Add("67AA53130A124B7EAC55A51F6F7C1E1E2B3310D42E0D04F7")
        li.Add("C9D7393ABB824981C65274925B35C93669F34E5E15619E80")
        Return li
    End Function
    ''' <summary>
    ''' Passes only if six entries of a match their fixed dd partners: a(0) with dd(1)=2, a(1) with
    ''' dd(6)=5, a(2) with dd(4)=5, a(3) with dd(5)=9, a(4) with dd(3)=8, and a(6) with dd(0)=8.
    ''' a(5) is not checked. VB's And evaluates every operand, so an array shorter than 7, or a dd
    ''' that is still Nothing, throws to the caller.
    ''' </summary>
    Friend Function proveriEdno(ByVal a() As Integer) As Boolean
        If a(1) = dd(6) And a(2) = dd(4) And a(0) = dd(1) And a(3) = dd(5) And _
        a(6) = dd(0) And _
            a(4) = dd(3) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Same comparison as proveriEdno but shifted up by ten, reading indexes 10 to 14 and 16; an
    ''' array needs at least 17 entries.
    ''' </summary>
    Friend Function proveriDve(ByVal a() As Integer) As Boolean
        If a(11) = dd(6) And a(12) = dd(4) And a(10) = dd(1) And a(13) = dd(5) And _
        a(16) = dd(0) And _
            a(14) = dd(3) Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Holds 21 entries keyed 0 to 20 with random fill. Keys 0, 1, 3, 4, 5 and 6 are then
    ''' overwritten with fixed values, so only those entries are predictable, and they are exactly
    ''' the ones the proveri functions read.
    ''' </summary>
    Friend Function ednoDveDic() As Dictionary(Of Integer, Integer)
        Dim d As New Dictionary(Of Integer, Integer)
        For i As Integer = 0 To 20
            d.Add(i, ET_Geometry.ETRandom(0, 20))
        Next i
        d(6) = 5
        d(4) = 5
        d(1) = 2
        d(5) = 9
        d(0) = 8
        d(3) = 8
        Return d
    End Function
    ''' <summary>
    ''' Hands product name, version, server and port to etGlo through s5 to s8, then reads s1. The
    ''' order matters, because s1 is read only after the settings are in place.
    ''' </summary>
    Friend Function OnakaLiPluva(ByVal sP As String, ByVal sV As String, ByVal sSer As String, ByVal iTCP As Integer) As Integer()
        Dim ddd(20) As Integer
        Try
            dd = ednoDveDic()
            If ETDeclarations.etGlo Is Nothing Then ETDeclarations.etGlo = New ETSCommonApp.ETGuse
            ETDeclarations.etGlo.s5 = sP
            ETDeclarations.etGlo.s6 = sV
            ETDeclarations.etGlo.s7 = sSer
            ETDeclarations.etGlo.s8 = iTCP
            Return ETDeclarations.etGlo.s1
        Catch ex As Exception
            Return ddd
        End Try
    End Function
    ''' <summary>
    ''' With no etGlo, nothing was checked out, so the result is True. Otherwise the result comes
    ''' from etGlo.ReleaseLicense, and an exception gives False.
    ''' </summary>
    Friend Function ETReleaseLicense() As Boolean
        Try
            If Not ETDeclarations.etGlo Is Nothing Then
                Return ETDeclarations.etGlo.ReleaseLicense
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Module
