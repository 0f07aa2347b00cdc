Imports Microsoft.Win32.Registry

''' <summary>
''' Builds a key string by picking chosen positions out of the string arrays ss and pp, then hands
''' it to cheti_mes as Key to decrypt or encrypt text. popLL and popPP supply the index lists, and
''' ggeettiitt and ppeettiitt join the array elements found at those indices. The three wrappers
''' always set Key before Content and call the cheti_mes method afterwards, returning an empty
''' string when that call reports failure or throws.
''' </summary>
Friend Module ETRegistry


    Friend sLLD As String = "ETSCommonApp.dll"

    ''' <summary>
    ''' Both ss and pp hold 21 elements, indices 0 to 20, so every index returned by popLL and popPP
    ''' falls inside them.
    ''' </summary>
    Friend bibi(20) As Integer, cici(10) As Integer

    Friend ss As String() = {"X", "X", "X", "X", "X", "X", "X", "X", "X", "X", "X", "X", "X", "X", "X", "X", "X", "X", "X", "X", "X"}
    Friend pp As String() = {"X", "X", "X", "X", "X", "X", "X", "X", "X", "X", "X", "X", "X", "X", "X", "X", "X", "X", "X", "X", "X"}

    Friend Function popLL() As List(Of Integer)
        Dim JK1 As New List(Of Integer)
        JK1.Add(2)
        JK1.Add(5)
        JK1.Add(7)
        JK1.Add(8)
        JK1.Add(9)
        JK1.Add(13)
        JK1.Add(14)
        JK1.Add(17)

        popLL = JK1
    End Function
    ''' <summary>
    ''' The order of this list does not change the key, because ppeettiitt walks pp by ascending
    ''' index and only tests membership here.
    ''' </summary>
    Friend Function popPP() As List(Of Integer)
        Dim JK1 As New List(Of Integer)
        JK1.Add(4)
        JK1.Add(9)
        JK1.Add(1)
        JK1.Add(8)
        JK1.Add(17)
        JK1.Add(6)
        JK1.Add(14)
        JK1.Add(2)

        popPP = JK1
    End Function

    ''' <summary>
    ''' Joins ss elements in ascending index order, so with SM = {2,5,7,8,9,13,14,17} the result is
    ''' ss(2) &amp; ss(5) &amp; ss(7) &amp; ss(8) &amp; ss(9) &amp; ss(13) &amp; ss(14) &amp;
    ''' ss(17); an index absent from the list is skipped.
    ''' </summary>
    Friend Function ggeettiitt() As String
        Dim JK As Integer
        Dim SM As List(Of Integer) = popLL()
        Dim aas As String = String.Empty
        For JK = 0 To UBound(ss)
            If Not SM.Contains(JK) Then
                Continue For
            End If
            aas = aas & ss(JK)
        Next
        ggeettiitt = aas
    End Function

    ''' <summary>
    ''' With popPP the ascending walk gives pp(1) &amp; pp(2) &amp; pp(4) &amp; pp(6) &amp; pp(8)
    ''' &amp; pp(9) &amp; pp(14) &amp; pp(17), not the list order 4, 9, 1, ...
    ''' </summary>
    Friend Function ppeettiitt() As String
        Dim JK As Integer
        Dim SM As List(Of Integer) = popPP()
        Dim aas As String = String.Empty
        For JK = 0 To UBound(pp)
            If Not SM.Contains(JK) Then
                Continue For
            End If
            aas = aas & pp(JK)
        Next
        ppeettiitt = aas
    End Function

    ''' <summary>
    ''' Same body as ET_Decrypt: an empty string means either a failed decrypt or an exception.
    ''' </summary>
    Friend Function otcrii(ByVal edno As String) As String
        Try
            cheti_mes.Key = ppeettiitt()
            cheti_mes.Content = edno
            If cheti_mes.DecryptString() Then
                otcrii = cheti_mes.Content
            Else
                otcrii = ""
            End If
        Catch
            otcrii = ""
        End Try
    End Function

    Friend Function ET_Decrypt(ByVal edno As String) As String
        Try
            cheti_mes.Key = ppeettiitt()
            cheti_mes.Content = edno
            If cheti_mes.DecryptString() Then
                ET_Decrypt = cheti_mes.Content
            Else
                ET_Decrypt = ""
            End If
        Catch
            ET_Decrypt = ""
        End Try
    End Function

    ''' <summary>
    ''' edno is both stored as Content and passed to EncryptString, and the result is read back from
    ''' Content.
    ''' </summary>
    Friend Function ET_Encrypt(ByVal edno As String) As String
        Try
            cheti_mes.Key = ppeettiitt()
            cheti_mes.Content = edno
            If cheti_mes.EncryptString(edno) Then
                ET_Encrypt = cheti_mes.Content
            Else
                ET_Encrypt = ""
            End If
        Catch
            ET_Encrypt = ""
        End Try
    End Function

End Module
