Namespace My

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "15.9.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase

        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)

#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
    Private Shared addedHandler As Boolean

    Private Shared addedHandlerLockObject As New Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
        If My.MyProject.Application.SaveMySettingsOnExit Then
            My.Settings.Save()
        End If
    End Sub
#End If
#End Region

        Public Shared ReadOnly Property [Default]() As MySettings
            Get

#If _MyType = "WindowsForms" Then
               If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.MyProject.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
                Return defaultInstance
            End Get
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("100")>  _
        Public Property wizLeft() As Integer
            Get
                Return CType(Me("wizLeft"),Integer)
            End Get
            Set
                Me("wizLeft") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("100")>  _
        Public Property wizTop() As Integer
            Get
                Return CType(Me("wizTop"),Integer)
            End Get
            Set
                Me("wizTop") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("600")>  _
        Public Property wizWidth() As Integer
            Get
                Return CType(Me("wizWidth"),Integer)
            End Get
            Set
                Me("wizWidth") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("600")>  _
        Public Property wizHeight() As Integer
            Get
                Return CType(Me("wizHeight"),Integer)
            End Get
            Set
                Me("wizHeight") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Interpolate")>  _
        Public Property activeCategory() As String
            Get
                Return CType(Me("activeCategory"),String)
            End Get
            Set
                Me("activeCategory") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property activeIndex() As Integer
            Get
                Return CType(Me("activeIndex"),Integer)
            End Get
            Set
                Me("activeIndex") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property helpDisplay() As Boolean
            Get
                Return CType(Me("helpDisplay"),Boolean)
            End Get
            Set
                Me("helpDisplay") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Solid")>  _
        Public Property ControlFillType() As String
            Get
                Return CType(Me("ControlFillType"),String)
            End Get
            Set
                Me("ControlFillType") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("192, 255, 255")>  _
        Public Property ControlFillColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("ControlFillColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("ControlFillColor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("255, 192, 128")>  _
        Public Property ControlFillColor2() As Global.System.Drawing.Color
            Get
                Return CType(Me("ControlFillColor2"),Global.System.Drawing.Color)
            End Get
            Set
                Me("ControlFillColor2") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Horizontal")>  _
        Public Property ControlFillGradientStyle() As String
            Get
                Return CType(Me("ControlFillGradientStyle"),String)
            End Get
            Set
                Me("ControlFillGradientStyle") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Horizontal")>  _
        Public Property ControlFillHatchStyle() As String
            Get
                Return CType(Me("ControlFillHatchStyle"),String)
            End Get
            Set
                Me("ControlFillHatchStyle") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property ControlFillTransparency() As Integer
            Get
                Return CType(Me("ControlFillTransparency"),Integer)
            End Get
            Set
                Me("ControlFillTransparency") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Blue")>  _
        Public Property ControlBorderColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("ControlBorderColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("ControlBorderColor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property ControlBorderWidth() As Integer
            Get
                Return CType(Me("ControlBorderWidth"),Integer)
            End Get
            Set
                Me("ControlBorderWidth") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Solid")>  _
        Public Property ControlBorderStyle() As String
            Get
                Return CType(Me("ControlBorderStyle"),String)
            End Get
            Set
                Me("ControlBorderStyle") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Title")>  _
        Public Property TitleText() As String
            Get
                Return CType(Me("TitleText"),String)
            End Get
            Set
                Me("TitleText") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Microsoft Sans Serif, 12pt")>  _
        Public Property TitleFont() As Global.System.Drawing.Font
            Get
                Return CType(Me("TitleFont"),Global.System.Drawing.Font)
            End Get
            Set
                Me("TitleFont") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property TitleColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("TitleColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("TitleColor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("255, 255, 192")>  _
        Public Property TitleBackColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("TitleBackColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("TitleBackColor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Solid")>  _
        Public Property TitleBackFillType() As String
            Get
                Return CType(Me("TitleBackFillType"),String)
            End Get
            Set
                Me("TitleBackFillType") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property TitleBackLineColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("TitleBackLineColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("TitleBackLineColor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property TitleBackDisplay() As Boolean
            Get
                Return CType(Me("TitleBackDisplay"),Boolean)
            End Get
            Set
                Me("TitleBackDisplay") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property TitleVisible() As Boolean
            Get
                Return CType(Me("TitleVisible"),Boolean)
            End Get
            Set
                Me("TitleVisible") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("50")>  _
        Public Property TitleLeft() As Integer
            Get
                Return CType(Me("TitleLeft"),Integer)
            End Get
            Set
                Me("TitleLeft") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("10")>  _
        Public Property TitleTop() As Integer
            Get
                Return CType(Me("TitleTop"),Integer)
            End Get
            Set
                Me("TitleTop") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Microsoft Sans Serif, 8.25pt")>  _
        Public Property AxisXFont() As Global.System.Drawing.Font
            Get
                Return CType(Me("AxisXFont"),Global.System.Drawing.Font)
            End Get
            Set
                Me("AxisXFont") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Microsoft Sans Serif, 8.25pt")>  _
        Public Property AxisYFont() As Global.System.Drawing.Font
            Get
                Return CType(Me("AxisYFont"),Global.System.Drawing.Font)
            End Get
            Set
                Me("AxisYFont") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property AxisXFontColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("AxisXFontColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("AxisXFontColor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property AxisYFontColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("AxisYFontColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("AxisYFontColor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property XmajorTickColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("XmajorTickColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("XmajorTickColor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("10")>  _
        Public Property XmajorTickLength() As Integer
            Get
                Return CType(Me("XmajorTickLength"),Integer)
            End Get
            Set
                Me("XmajorTickLength") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property XmajorTickWidth() As Integer
            Get
                Return CType(Me("XmajorTickWidth"),Integer)
            End Get
            Set
                Me("XmajorTickWidth") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property XmajorTickVisible() As Boolean
            Get
                Return CType(Me("XmajorTickVisible"),Boolean)
            End Get
            Set
                Me("XmajorTickVisible") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property XminorTickColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("XminorTickColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("XminorTickColor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("10")>  _
        Public Property XminorTickLength() As Integer
            Get
                Return CType(Me("XminorTickLength"),Integer)
            End Get
            Set
                Me("XminorTickLength") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property XminorTickWidth() As Integer
            Get
                Return CType(Me("XminorTickWidth"),Integer)
            End Get
            Set
                Me("XminorTickWidth") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property XminorTickVisible() As Boolean
            Get
                Return CType(Me("XminorTickVisible"),Boolean)
            End Get
            Set
                Me("XminorTickVisible") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property YmajorTickColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("YmajorTickColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("YmajorTickColor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("10")>  _
        Public Property YmajorTickLength() As Integer
            Get
                Return CType(Me("YmajorTickLength"),Integer)
            End Get
            Set
                Me("YmajorTickLength") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property YmajorTickWidth() As Integer
            Get
                Return CType(Me("YmajorTickWidth"),Integer)
            End Get
            Set
                Me("YmajorTickWidth") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property YmajorTickVisible() As Boolean
            Get
                Return CType(Me("YmajorTickVisible"),Boolean)
            End Get
            Set
                Me("YmajorTickVisible") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property YminorTickColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("YminorTickColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("YminorTickColor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("10")>  _
        Public Property YminorTickLength() As Integer
            Get
                Return CType(Me("YminorTickLength"),Integer)
            End Get
            Set
                Me("YminorTickLength") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property YminorTickWidth() As Integer
            Get
                Return CType(Me("YminorTickWidth"),Integer)
            End Get
            Set
                Me("YminorTickWidth") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property YminorTickVisible() As Boolean
            Get
                Return CType(Me("YminorTickVisible"),Boolean)
            End Get
            Set
                Me("YminorTickVisible") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("DarkGray")>  _
        Public Property XmajorGridColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("XmajorGridColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("XmajorGridColor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Solid")>  _
        Public Property XmajorGridStyle() As String
            Get
                Return CType(Me("XmajorGridStyle"),String)
            End Get
            Set
                Me("XmajorGridStyle") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property XmajorGridWidth() As Integer
            Get
                Return CType(Me("XmajorGridWidth"),Integer)
            End Get
            Set
                Me("XmajorGridWidth") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property XmajorGridVisible() As Boolean
            Get
                Return CType(Me("XmajorGridVisible"),Boolean)
            End Get
            Set
                Me("XmajorGridVisible") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("LightGray")>  _
        Public Property XminorGridColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("XminorGridColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("XminorGridColor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Dot")>  _
        Public Property XminorGridStyle() As String
            Get
                Return CType(Me("XminorGridStyle"),String)
            End Get
            Set
                Me("XminorGridStyle") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property XminorGridWidth() As Integer
            Get
                Return CType(Me("XminorGridWidth"),Integer)
            End Get
            Set
                Me("XminorGridWidth") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property XminorGridVisible() As Boolean
            Get
                Return CType(Me("XminorGridVisible"),Boolean)
            End Get
            Set
                Me("XminorGridVisible") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("DarkGray")>  _
        Public Property YmajorGridColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("YmajorGridColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("YmajorGridColor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Solid")>  _
        Public Property YmajorGridStyle() As String
            Get
                Return CType(Me("YmajorGridStyle"),String)
            End Get
            Set
                Me("YmajorGridStyle") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property YmajorGridWidth() As Integer
            Get
                Return CType(Me("YmajorGridWidth"),Integer)
            End Get
            Set
                Me("YmajorGridWidth") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property YmajorGridVisible() As Boolean
            Get
                Return CType(Me("YmajorGridVisible"),Boolean)
            End Get
            Set
                Me("YmajorGridVisible") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("LightGray")>  _
        Public Property YminorGridColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("YminorGridColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("YminorGridColor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Dot")>  _
        Public Property YminorGridStyle() As String
            Get
                Return CType(Me("YminorGridStyle"),String)
            End Get
            Set
                Me("YminorGridStyle") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property YminorGridWidth() As Integer
            Get
                Return CType(Me("YminorGridWidth"),Integer)
            End Get
            Set
                Me("YminorGridWidth") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property YminorGridVisible() As Boolean
            Get
                Return CType(Me("YminorGridVisible"),Boolean)
            End Get
            Set
                Me("YminorGridVisible") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Solid")>  _
        Public Property ChartLineStyle() As String
            Get
                Return CType(Me("ChartLineStyle"),String)
            End Get
            Set
                Me("ChartLineStyle") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property ChartLineColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("ChartLineColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("ChartLineColor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property ChartLineWidth() As Integer
            Get
                Return CType(Me("ChartLineWidth"),Integer)
            End Get
            Set
                Me("ChartLineWidth") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Solid")>  _
        Public Property ChartFillType() As String
            Get
                Return CType(Me("ChartFillType"),String)
            End Get
            Set
                Me("ChartFillType") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("192, 255, 192")>  _
        Public Property ChartFillColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("ChartFillColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("ChartFillColor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("192, 255, 255")>  _
        Public Property ChartFillColor2() As Global.System.Drawing.Color
            Get
                Return CType(Me("ChartFillColor2"),Global.System.Drawing.Color)
            End Get
            Set
                Me("ChartFillColor2") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Horizontal")>  _
        Public Property ChartFillGradientStyle() As String
            Get
                Return CType(Me("ChartFillGradientStyle"),String)
            End Get
            Set
                Me("ChartFillGradientStyle") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Horizontal")>  _
        Public Property ChartFillHatchStyle() As String
            Get
                Return CType(Me("ChartFillHatchStyle"),String)
            End Get
            Set
                Me("ChartFillHatchStyle") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property ZScaleAuto() As Boolean
            Get
                Return CType(Me("ZScaleAuto"),Boolean)
            End Get
            Set
                Me("ZScaleAuto") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property UserZScale() As Double
            Get
                Return CType(Me("UserZScale"),Double)
            End Get
            Set
                Me("UserZScale") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property ChartBase() As Single
            Get
                Return CType(Me("ChartBase"),Single)
            End Get
            Set
                Me("ChartBase") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property ChartBaseAuto() As Boolean
            Get
                Return CType(Me("ChartBaseAuto"),Boolean)
            End Get
            Set
                Me("ChartBaseAuto") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property VisObserverOffset() As Double
            Get
                Return CType(Me("VisObserverOffset"),Double)
            End Get
            Set
                Me("VisObserverOffset") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property VisTargetOffset() As Double
            Get
                Return CType(Me("VisTargetOffset"),Double)
            End Get
            Set
                Me("VisTargetOffset") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Green")>  _
        Public Property VisColorVisible() As Global.System.Drawing.Color
            Get
                Return CType(Me("VisColorVisible"),Global.System.Drawing.Color)
            End Get
            Set
                Me("VisColorVisible") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Red")>  _
        Public Property VisColorInvisible() As Global.System.Drawing.Color
            Get
                Return CType(Me("VisColorInvisible"),Global.System.Drawing.Color)
            End Get
            Set
                Me("VisColorInvisible") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("4")>  _
        Public Property VisLineWidth() As Integer
            Get
                Return CType(Me("VisLineWidth"),Integer)
            End Get
            Set
                Me("VisLineWidth") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Solid")>  _
        Public Property VisLineStyle() As String
            Get
                Return CType(Me("VisLineStyle"),String)
            End Get
            Set
                Me("VisLineStyle") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property VisEarthCurv() As Boolean
            Get
                Return CType(Me("VisEarthCurv"),Boolean)
            End Get
            Set
                Me("VisEarthCurv") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property VisRefraction() As Boolean
            Get
                Return CType(Me("VisRefraction"),Boolean)
            End Get
            Set
                Me("VisRefraction") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property VisRadio() As Boolean
            Get
                Return CType(Me("VisRadio"),Boolean)
            End Get
            Set
                Me("VisRadio") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0.13")>  _
        Public Property VisRefractionValue() As Double
            Get
                Return CType(Me("VisRefractionValue"),Double)
            End Get
            Set
                Me("VisRefractionValue") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1.333333")>  _
        Public Property VisRadioValue() As Double
            Get
                Return CType(Me("VisRadioValue"),Double)
            End Get
            Set
                Me("VisRadioValue") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property VisDrawBreaklines() As Boolean
            Get
                Return CType(Me("VisDrawBreaklines"),Boolean)
            End Get
            Set
                Me("VisDrawBreaklines") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("5")>  _
        Public Property VisRotationAngle() As Double
            Get
                Return CType(Me("VisRotationAngle"),Double)
            End Get
            Set
                Me("VisRotationAngle") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property VisDeletePrev() As Boolean
            Get
                Return CType(Me("VisDeletePrev"),Boolean)
            End Get
            Set
                Me("VisDeletePrev") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Solid")>  _
        Public Property GrLineStyle() As String
            Get
                Return CType(Me("GrLineStyle"),String)
            End Get
            Set
                Me("GrLineStyle") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property GrLineWidth() As Integer
            Get
                Return CType(Me("GrLineWidth"),Integer)
            End Get
            Set
                Me("GrLineWidth") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Red")>  _
        Public Property GrLineColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("GrLineColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("GrLineColor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Solid")>  _
        Public Property GrCrossStyle() As String
            Get
                Return CType(Me("GrCrossStyle"),String)
            End Get
            Set
                Me("GrCrossStyle") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property GrCrossWidth() As Integer
            Get
                Return CType(Me("GrCrossWidth"),Integer)
            End Get
            Set
                Me("GrCrossWidth") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Blue")>  _
        Public Property GrCrossColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("GrCrossColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("GrCrossColor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Solid")>  _
        Public Property GrVertStyle() As String
            Get
                Return CType(Me("GrVertStyle"),String)
            End Get
            Set
                Me("GrVertStyle") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property GrVertWidth() As Integer
            Get
                Return CType(Me("GrVertWidth"),Integer)
            End Get
            Set
                Me("GrVertWidth") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Gray")>  _
        Public Property GrVertColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("GrVertColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("GrVertColor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Solid")>  _
        Public Property GrDataStyle() As String
            Get
                Return CType(Me("GrDataStyle"),String)
            End Get
            Set
                Me("GrDataStyle") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property GrDataWidth() As Integer
            Get
                Return CType(Me("GrDataWidth"),Integer)
            End Get
            Set
                Me("GrDataWidth") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Gray")>  _
        Public Property GrDataColor() As Global.System.Drawing.Color
            Get
                Return CType(Me("GrDataColor"),Global.System.Drawing.Color)
            End Get
            Set
                Me("GrDataColor") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("100")>  _
        Public Property SampleDistance() As Double
            Get
                Return CType(Me("SampleDistance"),Double)
            End Get
            Set
                Me("SampleDistance") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Black")>  _
        Public Property VisColorNoData() As Global.System.Drawing.Color
            Get
                Return CType(Me("VisColorNoData"),Global.System.Drawing.Color)
            End Get
            Set
                Me("VisColorNoData") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property TinUseSample() As Boolean
            Get
                Return CType(Me("TinUseSample"),Boolean)
            End Get
            Set
                Me("TinUseSample") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property bAdd() As Boolean
            Get
                Return CType(Me("bAdd"),Boolean)
            End Get
            Set
                Me("bAdd") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property closeMainDialog() As Boolean
            Get
                Return CType(Me("closeMainDialog"),Boolean)
            End Get
            Set
                Me("closeMainDialog") = value
            End Set
        End Property

        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property addHalfCell() As Boolean
            Get
                Return CType(Me("addHalfCell"),Boolean)
            End Get
            Set
                Me("addHalfCell") = value
            End Set
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0.13")>  _
        Public ReadOnly Property defaultRefractionValue() As Double
            Get
                Return CType(Me("defaultRefractionValue"),Double)
            End Get
        End Property

        <Global.System.Configuration.ApplicationScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1.333333")>  _
        Public ReadOnly Property defaultRadioValue() As Double
            Get
                Return CType(Me("defaultRadioValue"),Double)
            End Get
        End Property
    End Class
End Namespace

#If _MyType = "WindowsForms" Then
    Namespace My

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.ZaldeRia.My.MySettings
            Get
                Return Global.ZaldeRia.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
#End If
