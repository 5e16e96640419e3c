' Adds Lao tool buttons to the Standard toolbar of the Word, Excel or PowerPoint host that loads
' it, and starts a separate executable when one is clicked. OnConnection tests the host's type and
' keeps a typed reference to it. It then asks MsOfficeControls to delete and add the buttons,
' storing each returned button in a WithEvents field so that its Click handler is wired. Every
' Click handler builds the same install folder from the system drive, switches the process working
' directory there, starts one executable without waiting, and restores the directory.
' OnBeginShutdown deletes the same captions for each host, using the typed reference saved at
' connection.
Imports System.IO
Imports System.Runtime.InteropServices

''' <summary>
''' The ProgId here is the same text that OnConnection wraps as "!&lt;KhmerConversion.Connect&gt;"
''' for each button, so both must be changed together.
''' </summary>
<GuidAttribute("A738BC86-8FC8-452E-9332-94CE914A4432"), ProgId("KhmerConversion.Connect")> _
Public Class Connect
    Implements Extensibility.IDTExtensibility2

    ''' <summary>
    ''' Host object as passed to OnConnection. Its runtime type decides which of the three host
    ''' branches runs, both at connection and at shutdown.
    ''' </summary>
    Private applicationObject As Object
    Private addInInstance As Object
    ''' <summary>
    ''' At most one of these three is set, by the matching branch of OnConnection, and the other two
    ''' stay Nothing. OnBeginShutdown reads the one that its own type test selects.
    ''' </summary>
    Private WrdApp As Microsoft.Office.Interop.Word.Application
    Private XslApp As Microsoft.Office.Interop.Excel.Application
    Private PptApp As Microsoft.Office.Interop.PowerPoint.Application

    ''' <summary>
    ''' Eleven buttons across the three hosts: five for Word and three each for Excel and
    ''' PowerPoint. Assigning one of these WithEvents fields in OnConnection is what attaches its
    ''' Handles clause, so a handler cannot fire before that assignment. Holding the button in a
    ''' field keeps the hookup for as long as this object lives.
    ''' </summary>
    Private WithEvents BtnWrdCon As Microsoft.Office.Core.CommandBarButton
    Private WithEvents BtnXslCon As Microsoft.Office.Core.CommandBarButton
    Private WithEvents BtnPptCon As Microsoft.Office.Core.CommandBarButton
    Private WithEvents BtnWrdLB As Microsoft.Office.Core.CommandBarButton
    Private WithEvents BtnPptLB As Microsoft.Office.Core.CommandBarButton
    Private WithEvents BtnWrdSP As Microsoft.Office.Core.CommandBarButton
    Private WithEvents BtnWrdColl As Microsoft.Office.Core.CommandBarButton
    Private WithEvents BtnXslColl As Microsoft.Office.Core.CommandBarButton
    Private WithEvents BtnWrdDic As Microsoft.Office.Core.CommandBarButton
    Private WithEvents BtnXslDic As Microsoft.Office.Core.CommandBarButton
    Private WithEvents BtnPptDic As Microsoft.Office.Core.CommandBarButton

    ''' <summary>
    ''' Scratch values shared by every Click handler. Each handler overwrites all three before
    ''' reading them, so no value carries meaning from one click to the next.
    ''' </summary>
    Dim Path As String
    Dim RootPath As String
    Dim OrigPath As String

    ''' <summary>
    ''' Starts PowerPointDictionary.exe. The other ten handlers follow exactly these steps and
    ''' differ only in the executable name.
    ''' </summary>
    Private Sub BtnPptDic_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles BtnPptDic.Click
        Dim Sys_Dur As String, Ary_Dur() As String
        Sys_Dur = System.Environment.SystemDirectory
        ReDim Ary_Dur(Sys_Dur.Split("\"c).Length())
        ' Splitting on backslash makes the first element the drive. For example,
        ' "C:\Windows\system32" gives "C:", "Windows" and "system32", so RootPath becomes "C:" and
        ' the folder below becomes "C:\Program Files\Lao Standardization".
        Ary_Dur = System.Environment.SystemDirectory.Split("\"c)
        'Put the root path into RootPath variable
        RootPath = Ary_Dur(0)
        'Change Path to LaoStandardization
        OrigPath = System.Environment.CurrentDirectory
        ' The working directory belongs to the whole host process, and Shell starts the child with
        ' it inherited, so the launched program begins in its own folder. If the folder does not
        ' exist, this assignment throws before the Try, the directory stays as it was, and nothing
        ' is started.
        System.Environment.CurrentDirectory = RootPath + "\Program Files\Lao Standardization"
        'Execute the programs
        Path = RootPath + "\Program Files\Lao Standardization"
        ' With Wait set to False, Shell returns once the process has started, so the host is not
        ' blocked and the directory can be put back at once. If Shell throws, for example on a
        ' missing file, Finally still puts it back.
        Try
            ' vbNormalFocus opens the program's window at normal size with focus. The process ID
            ' that Shell returns is not kept, so the add-in has no further hold on the started
            ' program.
            Shell(Path + "\PowerPointDictionary.exe", vbNormalFocus, False)
        Finally
            'Reset Product Path
            System.Environment.CurrentDirectory = OrigPath
        End Try

    End Sub

    ''' <summary>
    ''' Starts wordDictionary.exe for the Word dictionary button, with the steps traced in
    ''' BtnPptDic_Click.
    ''' </summary>
    Private Sub BtnWrdDic_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles BtnWrdDic.Click
        Dim Sys_Dur As String, Ary_Dur() As String
        Sys_Dur = System.Environment.SystemDirectory
        ReDim Ary_Dur(Sys_Dur.Split("\"c).Length())
        Ary_Dur = System.Environment.SystemDirectory.Split("\"c)
        'Put the root path into RootPath variable
        RootPath = Ary_Dur(0)
        'Change Path to LaoStandardization
        OrigPath = System.Environment.CurrentDirectory
        System.Environment.CurrentDirectory = RootPath + "\Program Files\Lao Standardization"
        'Execute the programs
        Path = RootPath + "\Program Files\Lao Standardization"
        Try
            Shell(Path + "\wordDictionary.exe", vbNormalFocus, False)
        Finally
            'Reset Product Path
            System.Environment.CurrentDirectory = OrigPath
        End Try

    End Sub

    ''' <summary>
    ''' Starts ExcelDictionary.exe for the Excel dictionary button, with the same folder and
    ''' directory handling as the other handlers.
    ''' </summary>
    Private Sub BtnXslDic_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles BtnXslDic.Click
        Dim Sys_Dur As String, Ary_Dur() As String
        Sys_Dur = System.Environment.SystemDirectory
        ReDim Ary_Dur(Sys_Dur.Split("\"c).Length())
        Ary_Dur = System.Environment.SystemDirectory.Split("\"c)
        'Put the root path into RootPath variable
        RootPath = Ary_Dur(0)
        'Change Path to LaoStandardization
        OrigPath = System.Environment.CurrentDirectory
        System.Environment.CurrentDirectory = RootPath + "\Program Files\Lao Standardization"
        'Execute the programs
        Path = RootPath + "\Program Files\Lao Standardization"
        Try
            Shell(Path + "\ExcelDictionary.exe", vbNormalFocus, False)
        Finally
            'Reset Product Path
            System.Environment.CurrentDirectory = OrigPath
        End Try

    End Sub

    ''' <summary>
    ''' Starts PowerPointConversion.exe for the PowerPoint conversion button.
    ''' </summary>
    Private Sub BtnPptCon_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles BtnPptCon.Click
        Dim Sys_Dur As String, Ary_Dur() As String
        Sys_Dur = System.Environment.SystemDirectory
        ReDim Ary_Dur(Sys_Dur.Split("\"c).Length())
        Ary_Dur = System.Environment.SystemDirectory.Split("\"c)
        'Put the root path into RootPath variable
        RootPath = Ary_Dur(0)
        'Change Path to LaoStandardization
        OrigPath = System.Environment.CurrentDirectory
        System.Environment.CurrentDirectory = RootPath + "\Program Files\Lao Standardization"
        'Execute the programs
        Path = RootPath + "\Program Files\Lao Standardization"
        Try
            Shell(Path + "\PowerPointConversion.exe", vbNormalFocus, False)
        Finally
            'Reset Product Path
            System.Environment.CurrentDirectory = OrigPath
        End Try

    End Sub

    ''' <summary>
    ''' Starts wordConversion.exe for the Word conversion button.
    ''' </summary>
    Private Sub BtnWrdCon_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles BtnWrdCon.Click
        Dim Sys_Dur As String, Ary_Dur() As String
        Sys_Dur = System.Environment.SystemDirectory
        ReDim Ary_Dur(Sys_Dur.Split("\"c).Length())
        Ary_Dur = System.Environment.SystemDirectory.Split("\"c)
        'Put the root path into RootPath variable
        RootPath = Ary_Dur(0)
        'Change Path to LaoStandardization
        OrigPath = System.Environment.CurrentDirectory
        System.Environment.CurrentDirectory = RootPath + "\Program Files\Lao Standardization"
        'Execute the programs
        Path = RootPath + "\Program Files\Lao Standardization"
        Try
            Shell(Path + "\wordConversion.exe", vbNormalFocus, False)
        Finally
            'Reset Product Path
            System.Environment.CurrentDirectory = OrigPath
        End Try

    End Sub

    ''' <summary>
    ''' Starts ExcelConversion.exe for the Excel conversion button.
    ''' </summary>
    Private Sub BtnXslCon_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles BtnXslCon.Click
        Dim Sys_Dur As String, Ary_Dur() As String
        Sys_Dur = System.Environment.SystemDirectory
        ReDim Ary_Dur(Sys_Dur.Split("\"c).Length())
        Ary_Dur = System.Environment.SystemDirectory.Split("\"c)
        'Put the root path into RootPath variable
        RootPath = Ary_Dur(0)
        'Change Path to LaoStandardization
        OrigPath = System.Environment.CurrentDirectory
        System.Environment.CurrentDirectory = RootPath + "\Program Files\Lao Standardization"
        'Execute the programs
        Path = RootPath + "\Program Files\Lao Standardization"
        Try
            Shell(Path + "\ExcelConversion.exe", vbNormalFocus, False)
        Finally
            'Reset Product Path
            System.Environment.CurrentDirectory = OrigPath
        End Try

    End Sub

    ''' <summary>
    ''' Starts LineBreakPP.exe for the PowerPoint line break button.
    ''' </summary>
    Private Sub BtnPptLB_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles BtnPptLB.Click
        Dim Sys_Dur As String, Ary_Dur() As String
        Sys_Dur = System.Environment.SystemDirectory
        ReDim Ary_Dur(Sys_Dur.Split("\"c).Length())
        Ary_Dur = System.Environment.SystemDirectory.Split("\"c)
        'Put the root path into RootPath variable
        RootPath = Ary_Dur(0)
        'Change Path to LaoStandardization
        OrigPath = System.Environment.CurrentDirectory
        System.Environment.CurrentDirectory = RootPath + "\Program Files\Lao Standardization"
        'Execute the programs
        Path = RootPath + "\Program Files\Lao Standardization"
        Try
            Shell(Path + "\LineBreakPP.exe", vbNormalFocus, False)
        Finally
            'Reset Product Path
            System.Environment.CurrentDirectory = OrigPath
        End Try

    End Sub

    ''' <summary>
    ''' Starts LineBreakingWORD.exe for the Word line break button.
    ''' </summary>
    Private Sub BtnWrdLB_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles BtnWrdLB.Click
        Dim Sys_Dur As String, Ary_Dur() As String
        Sys_Dur = System.Environment.SystemDirectory
        ReDim Ary_Dur(Sys_Dur.Split("\"c).Length())
        Ary_Dur = System.Environment.SystemDirectory.Split("\"c)
        'Put the root path into RootPath variable
        RootPath = Ary_Dur(0)
        'Change Path to LaoStandardization
        OrigPath = System.Environment.CurrentDirectory
        System.Environment.CurrentDirectory = RootPath + "\Program Files\Lao Standardization"
        'Execute the programs
        Path = RootPath + "\Program Files\Lao Standardization"
        Try
            Shell(Path + "\LineBreakingWORD.exe", vbNormalFocus, False)
        Finally
            'Reset Product Path
            System.Environment.CurrentDirectory = OrigPath
        End Try
    End Sub

    ''' <summary>
    ''' Starts SpellChecker.exe. Only Word has a spelling check button, so only WrdApp's toolbar can
    ''' raise this handler.
    ''' </summary>
    Private Sub BtnWrdSP_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles BtnWrdSP.Click
        Dim Sys_Dur As String, Ary_Dur() As String
        Sys_Dur = System.Environment.SystemDirectory
        ReDim Ary_Dur(Sys_Dur.Split("\"c).Length())
        Ary_Dur = System.Environment.SystemDirectory.Split("\"c)
        'Put the root path into RootPath variable
        RootPath = Ary_Dur(0)
        'Change Path to LaoStandardization
        OrigPath = System.Environment.CurrentDirectory
        System.Environment.CurrentDirectory = RootPath + "\Program Files\Lao Standardization"
        'Execute the programs
        Path = RootPath + "\Program Files\Lao Standardization"
        Try
            Shell(Path + "\SpellChecker.exe", vbNormalFocus, False)
        Finally
            'Reset Product Path
            System.Environment.CurrentDirectory = OrigPath
        End Try
    End Sub

    ''' <summary>
    ''' Starts WordCollation.exe for the Word sorting button.
    ''' </summary>
    Private Sub BtnWrdColl_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles BtnWrdColl.Click
        Dim Sys_Dur As String, Ary_Dur() As String
        Sys_Dur = System.Environment.SystemDirectory
        ReDim Ary_Dur(Sys_Dur.Split("\"c).Length())
        Ary_Dur = System.Environment.SystemDirectory.Split("\"c)
        'Put the root path into RootPath variable
        RootPath = Ary_Dur(0)
        'Change Path to LaoStandardization
        OrigPath = System.Environment.CurrentDirectory
        System.Environment.CurrentDirectory = RootPath + "\Program Files\Lao Standardization"
        'Execute the programs
        Path = RootPath + "\Program Files\Lao Standardization"
        Try
            Shell(Path + "\WordCollation.exe", vbNormalFocus, False)
        Finally
            'Reset Product Path
            System.Environment.CurrentDirectory = OrigPath
        End Try
    End Sub

    ''' <summary>
    ''' Starts ExcelCollation.exe for the Excel sorting button.
    ''' </summary>
    Private Sub BtnXslColl_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles BtnXslColl.Click
        Dim Sys_Dur As String, Ary_Dur() As String
        Sys_Dur = System.Environment.SystemDirectory
        ReDim Ary_Dur(Sys_Dur.Split("\"c).Length())
        Ary_Dur = System.Environment.SystemDirectory.Split("\"c)
        'Put the root path into RootPath variable
        RootPath = Ary_Dur(0)
        'Change Path to LaoStandardization
        OrigPath = System.Environment.CurrentDirectory
        System.Environment.CurrentDirectory = RootPath + "\Program Files\Lao Standardization"
        'Execute the programs
        Path = RootPath + "\Program Files\Lao Standardization"
        Try
            Shell(Path + "\ExcelCollation.exe", vbNormalFocus, False)
        Finally
            'Reset Product Path
            System.Environment.CurrentDirectory = OrigPath
        End Try
    End Sub

    ''' <summary>
    ''' Runs as the host begins to close and removes this add-in's captions, choosing the host by
    ''' the same type test as OnConnection. It relies on OnConnection having stored WrdApp, XslApp
    ''' or PptApp first. The captions in each branch must match those added for that host, or a
    ''' button stays on the toolbar.
    ''' </summary>
    Sub OnBeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown

        If TypeOf applicationObject Is Microsoft.Office.Interop.Word.Application Then

            ' Word gets all five captions, matching the five Word buttons created at connection.
            Dim ControlWord As New MsOfficeControls(WrdApp)

            'Delete buttons
            ControlWord.DelButton("Standard", "Lao Unicode Conversion")
            ControlWord.DelButton("Standard", "Lao Line Break")
            ControlWord.DelButton("Standard", "Lao Spelling Check")
            ControlWord.DelButton("Standard", "Lao Sorting")
            ControlWord.DelButton("Standard", "Lao Dictionary")

        ElseIf TypeOf applicationObject Is Microsoft.Office.Interop.Excel.Application Then

            ' Excel has no line break or spelling check button, so only its three captions are
            ' deleted.
            Dim ControlExcel As New MsOfficeControls(XslApp)

            'Delete buttons
            ControlExcel.DelButton("Standard", "Lao Unicode Conversion")
            ControlExcel.DelButton("Standard", "Lao Sorting")
            ControlExcel.DelButton("Standard", "Lao Dictionary")

        ElseIf TypeOf applicationObject Is Microsoft.Office.Interop.PowerPoint.Application Then

            ' PowerPoint has no spelling check or sorting button, so only its three captions are
            ' deleted.
            Dim ControlPowerPoint As New MsOfficeControls(PptApp)

            'Delete buttons
            ControlPowerPoint.DelButton("Standard", "Lao Unicode Conversion")
            ControlPowerPoint.DelButton("Standard", "Lao Line Break")
            ControlPowerPoint.DelButton("Standard", "Lao Dictionary")

        End If

    End Sub

    ''' <summary>
    ''' Required by IDTExtensibility2 and left empty, as nothing here depends on other add-ins
    ''' changing.
    ''' </summary>
    Sub OnAddInsUpdate(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate

    End Sub

    ''' <summary>
    ''' Required by IDTExtensibility2 and left empty, because the buttons are already added in
    ''' OnConnection.
    ''' </summary>
    Sub OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete

    End Sub

    ''' <summary>
    ''' Required by IDTExtensibility2 and left empty. Toolbar clean-up is done in OnBeginShutdown,
    ''' which the host calls as it starts to close.
    ''' </summary>
    Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection

    End Sub

    ''' <summary>
    ''' Called by the host when the add-in loads. Each branch first deletes every caption it is
    ''' about to add and then adds it, so the same caption list appears twice here and again in
    ''' OnBeginShutdown. An unrecognised host type passes through all branches, leaving every button
    ''' field Nothing and no handler active.
    ''' </summary>
    Sub OnConnection(ByVal application As Object, ByVal connectMode As Extensibility.ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection

        Me.applicationObject = application
        Me.addInInstance = addInInst

        If TypeOf applicationObject Is Microsoft.Office.Interop.Word.Application Then
            ' Object is converted to the typed Word reference. The TypeOf test above ensures the
            ' conversion succeeds.
            WrdApp = applicationObject

            Dim ControlWord As New MsOfficeControls(WrdApp)

            'Delete buttons
            ControlWord.DelButton("Standard", "Lao Unicode Conversion")
            ControlWord.DelButton("Standard", "Lao Line Break")
            ControlWord.DelButton("Standard", "Lao Spelling Check")
            ControlWord.DelButton("Standard", "Lao Sorting")
            ControlWord.DelButton("Standard", "Lao Dictionary")

            ' The third argument repeats the class's ProgId in the "!<ProgId>" form. The returned
            ' button goes into its WithEvents field, so BtnWrdCon_Click receives its clicks, and
            ' likewise for the four lines below.
            BtnWrdCon = ControlWord.AddButtonInToolBar("Standard", "Lao Unicode Conversion", "!<KhmerConversion.Connect>")
            BtnWrdLB = ControlWord.AddButtonInToolBar("Standard", "Lao Line Break", "!<KhmerConversion.Connect>")
            BtnWrdSP = ControlWord.AddButtonInToolBar("Standard", "Lao Spelling Check", "!<KhmerConversion.Connect>")
            BtnWrdColl = ControlWord.AddButtonInToolBar("Standard", "Lao Sorting", "!<KhmerConversion.Connect>")
            BtnWrdDic = ControlWord.AddButtonInToolBar("Standard", "Lao Dictionary", "!<KhmerConversion.Connect>")

        ElseIf TypeOf applicationObject Is Microsoft.Office.Interop.Excel.Application Then
            ' The Excel reference is kept so that OnBeginShutdown can build its MsOfficeControls
            ' without converting the host again.
            XslApp = applicationObject

            Dim ControlExcel As New MsOfficeControls(XslApp)

            'Delete buttons
            ControlExcel.DelButton("Standard", "Lao Unicode Conversion")
            ControlExcel.DelButton("Standard", "Lao Sorting")
            ControlExcel.DelButton("Standard", "Lao Dictionary")

            ' Three Excel buttons are added, each paired with its own handler through the field it
            ' is stored in.
            BtnXslCon = ControlExcel.AddButtonInToolBar("Standard", "Lao Unicode Conversion", "!<KhmerConversion.Connect>")
            BtnXslColl = ControlExcel.AddButtonInToolBar("Standard", "Lao Sorting", "!<KhmerConversion.Connect>")
            BtnXslDic = ControlExcel.AddButtonInToolBar("Standard", "Lao Dictionary", "!<KhmerConversion.Connect>")


        ElseIf TypeOf applicationObject Is Microsoft.Office.Interop.PowerPoint.Application Then
            ' The PowerPoint reference is kept for OnBeginShutdown, just as for the other two
            ' hosts.
            PptApp = applicationObject

            Dim ControlPowerPoint As New MsOfficeControls(PptApp)

            'Delete buttons
            ControlPowerPoint.DelButton("Standard", "Lao Unicode Conversion")
            ControlPowerPoint.DelButton("Standard", "Lao Line Break")
            ControlPowerPoint.DelButton("Standard", "Lao Dictionary")

            BtnPptCon = ControlPowerPoint.AddButtonInToolBar("Standard", "Lao Unicode Conversion", "!<KhmerConversion.Connect>")
            BtnPptLB = ControlPowerPoint.AddButtonInToolBar("Standard", "Lao Line Break", "!<KhmerConversion.Connect>")
            BtnPptDic = ControlPowerPoint.AddButtonInToolBar("Standard", "Lao Dictionary", "!<KhmerConversion.Connect>")

        End If

    End Sub
End Class
