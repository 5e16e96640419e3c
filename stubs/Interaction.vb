' Stand-in: GetObject and Shell, the two members of Visual Basic's run-time that fail under Mono
' (no COM; backslash paths), and the running stand-in applications of this process.
Imports System.IO

Public Module OfficeInteraction

    ''' <summary>Returns the running stand-in application for the ProgId, as GetObject does for a running Office program.</summary>
    Public Function GetObject(Optional ByVal PathName As String = Nothing, Optional ByVal [Class] As String = Nothing) As Object
        Dim app As Object = StandInApplications.Find([Class])
        If app Is Nothing Then Throw New Exception("Cannot create ActiveX component.")
        Return app
    End Function

    ''' <summary>Starts a program, with its backslashes turned into slashes.</summary>
    Public Function Shell(ByVal PathName As String, Optional ByVal Style As AppWinStyle = AppWinStyle.MinimizedFocus, Optional ByVal Wait As Boolean = False, Optional ByVal Timeout As Integer = -1) As Integer
        Return Microsoft.VisualBasic.Interaction.Shell(PathName.Replace("\"c, "/"c), Style, Wait, Timeout)
    End Function

End Module

''' <summary>Stand-in bookkeeping: one running application per ProgId and process, and the documents written back at exit.</summary>
Friend Module StandInApplications

    Private ReadOnly Running As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly OpenDocuments As New List(Of IStandInDocument)
    Private exitHooked As Boolean

    ''' <summary>The variable that names the document file of each application, by ProgId.</summary>
    Private ReadOnly Variables As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"Word.Application", "WORD_DOCUMENT"},
        {"Excel.Application", "EXCEL_WORKBOOK"},
        {"PowerPoint.Application", "POWERPOINT_PRESENTATION"}}

    ''' <summary>Called by each stand-in application as it starts: one per ProgId and process.</summary>
    Friend Sub Register(ByVal progId As String, ByVal app As Object)
        Running(progId) = app
    End Sub

    ''' <summary>
    ''' The running application for the ProgId, where its variable is set: started on the document
    ''' that the variable names, or with nothing open where it is empty. Unset: not running.
    ''' </summary>
    Friend Function Find(ByVal progId As String) As Object
        If progId Is Nothing Then Return Nothing
        If Running.ContainsKey(progId) Then Return Running(progId)
        If Not Variables.ContainsKey(progId) Then Return Nothing
        Dim path As String = Environment.GetEnvironmentVariable(Variables(progId))
        If path Is Nothing Then Return Nothing
        Dim appType As Type = GetType(StandInApplications).Assembly.GetTypes().First(
            Function(t) t.GetCustomAttributes(GetType(Runtime.InteropServices.ProgIdAttribute), False).Cast(Of Runtime.InteropServices.ProgIdAttribute)().Any(
                Function(a) String.Equals(a.Value, progId, StringComparison.OrdinalIgnoreCase)))
        Dim app As IStandInApplication = CType(Activator.CreateInstance(appType), IStandInApplication)
        If path <> "" Then app.OpenFile(path)
        Return app
    End Function

    ''' <summary>Keeps a document to be written back to its file when the process ends, if it changed.</summary>
    Friend Sub Track(ByVal doc As IStandInDocument)
        OpenDocuments.Add(doc)
        If Not exitHooked Then
            exitHooked = True
            AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf WriteBack
        End If
    End Sub

    Friend Sub Untrack(ByVal doc As IStandInDocument)
        OpenDocuments.Remove(doc)
    End Sub

    Private Sub WriteBack(ByVal sender As Object, ByVal e As EventArgs)
        For Each doc As IStandInDocument In OpenDocuments.ToArray()
            If doc.Changed Then doc.WriteFile(doc.FilePath)
        Next
    End Sub

End Module

''' <summary>What the bookkeeping needs of a stand-in application.</summary>
Friend Interface IStandInApplication
    Sub OpenFile(ByVal path As String)
End Interface

''' <summary>What the bookkeeping needs of a stand-in document.</summary>
Friend Interface IStandInDocument
    ReadOnly Property FilePath As String
    ReadOnly Property Changed As Boolean
    Sub WriteFile(ByVal path As String)
End Interface
