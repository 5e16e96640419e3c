' Stand-in for PowerPoint (Microsoft.Office.Interop.PowerPoint): the application and its
' presentations, read from and written to the stand-in's text files, where "# slide" starts a
' slide, "# master" the slide master and "# notes" the notes page of the slide before it, and each
' line after one of them is one text shape. The shapes and their text are in PowerPointShapes.vb.
Imports System.IO
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.PowerPoint

    ''' <summary>The running PowerPoint: one per process; started on POWERPOINT_PRESENTATION, or with nothing open by New.</summary>
    <Global.System.Runtime.InteropServices.ProgId("PowerPoint.Application")>
    Partial Public Class Application
        Implements IStandInApplication

        Public ReadOnly Property CommandBars As New Microsoft.Office.Core.CommandBars
        Public ReadOnly Property Presentations As New Presentations
        Public Property Visible As MsoTriState = MsoTriState.msoFalse

        Public Sub New()
            StandInApplications.Register("PowerPoint.Application", Me)
        End Sub

        ''' <summary>The presentation opened last; throws when none is open.</summary>
        Public ReadOnly Property ActivePresentation As Presentation
            Get
                Return Presentations.List.Last()
            End Get
        End Property

        Private Sub OpenFile(ByVal path As String) Implements IStandInApplication.OpenFile
            Presentations.Open(path)
        End Sub
    End Class

    ''' <summary>The open presentations, counted from 1.</summary>
    Partial Public Class Presentations
        Friend ReadOnly List As New List(Of Presentation)

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As Presentation
            Get
                Return List(index - 1)
            End Get
        End Property

        ''' <summary>Reads the file into a new presentation, which becomes the active one.</summary>
        Public Function Open(ByVal FileName As String, Optional ByVal [ReadOnly] As MsoTriState = MsoTriState.msoFalse, Optional ByVal Untitled As MsoTriState = MsoTriState.msoFalse, Optional ByVal WithWindow As MsoTriState = MsoTriState.msoTrue) As Presentation
            Dim pres As New Presentation(Me, FileName)
            List.Add(pres)
            StandInApplications.Track(pres)
            Return pres
        End Function
    End Class

    Public Enum PpSaveAsFileType
        ppSaveAsDefault = 11
    End Enum

    ''' <summary>One presentation file: its slides (each with a notes page) and its slide master.</summary>
    Partial Public Class Presentation
        Implements IStandInDocument

        Private ReadOnly owner As Presentations
        Private path As String
        Friend Changed As Boolean

        Public ReadOnly Property Slides As New Slides
        Public ReadOnly Property SlideMaster As New Master

        Friend Sub New(ByVal owner As Presentations, ByVal fileName As String)
            Me.owner = owner
            path = IO.Path.GetFullPath(fileName)
            Dim tokens As New FontTokens
            Dim target As Shapes = Nothing
            For Each line As String In File.ReadAllLines(path, Text.Encoding.UTF8)
                Select Case line.Trim()
                    Case "# slide"
                        Slides.List.Add(New Slide)
                        target = Slides.List.Last().Shapes
                    Case "# master"
                        target = SlideMaster.Shapes
                    Case "# notes"
                        target = Slides.List.Last().NotesPage.Shapes
                    Case Else
                        If target IsNot Nothing Then target.List.Add(New Shape(Me, tokens.Parse(line)))
                End Select
            Next
        End Sub

        Public ReadOnly Property FullName As String
            Get
                Return path
            End Get
        End Property

        ''' <summary>msoTrue while nothing has changed since the file was read or saved.</summary>
        Public ReadOnly Property Saved As MsoTriState
            Get
                Return If(Changed, MsoTriState.msoFalse, MsoTriState.msoTrue)
            End Get
        End Property

        Public Sub Save()
            WriteFile(path)
        End Sub

        ''' <summary>Writes the presentation to the new file, which it bears from then on.</summary>
        Public Sub SaveAs(ByVal FileName As String, Optional ByVal FileFormat As PpSaveAsFileType = PpSaveAsFileType.ppSaveAsDefault, Optional ByVal EmbedTrueTypeFonts As MsoTriState = MsoTriState.msoTriStateMixed)
            path = IO.Path.GetFullPath(FileName)
            WriteFile(path)
        End Sub

        ''' <summary>Closes the presentation without saving it.</summary>
        Public Sub Close()
            owner.List.Remove(Me)
            StandInApplications.Untrack(Me)
        End Sub

        Private ReadOnly Property FilePath As String Implements IStandInDocument.FilePath
            Get
                Return path
            End Get
        End Property

        Private ReadOnly Property IsChanged As Boolean Implements IStandInDocument.Changed
            Get
                Return Changed
            End Get
        End Property

        ''' <summary>The master first, then each slide followed by its notes page, if they hold shapes.</summary>
        Private Sub WriteFile(ByVal fileName As String) Implements IStandInDocument.WriteFile
            Dim tokens As New FontTokens
            Dim lines As New List(Of String)
            Dim addShapes = Sub(header As String, shapes As Shapes)
                                lines.Add(header)
                                lines.AddRange(shapes.List.Select(Function(s) tokens.Format(s.TextFrame.Chars)))
                            End Sub
            If SlideMaster.Shapes.Count > 0 Then addShapes("# master", SlideMaster.Shapes)
            For Each s As Slide In Slides.List
                addShapes("# slide", s.Shapes)
                If s.NotesPage.Shapes.Count > 0 Then addShapes("# notes", s.NotesPage.Shapes)
            Next
            File.WriteAllLines(fileName, lines)
            Changed = False
        End Sub
    End Class

End Namespace
