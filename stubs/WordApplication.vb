' Stand-in for Word (Microsoft.Office.Interop.Word): the application, one per process, running on
' the document that WORD_DOCUMENT names (or started by New ApplicationClass with nothing open); its
' documents, selection and window. Documents and ranges are in WordDocument.vb and WordRange.vb.
Namespace Microsoft.Office.Interop.Word

    ''' <summary>The running Word.</summary>
    Partial Public Class Application
        Implements IStandInApplication

        Public ReadOnly Property CommandBars As New Microsoft.Office.Core.CommandBars
        Public ReadOnly Property Documents As Documents
        Public ReadOnly Property ActiveWindow As New Window
        Public Property Visible As Boolean
        ''' <summary>The document opened last; Nothing while none is open.</summary>
        Friend Active As Document

        Public Sub New()
            Documents = New Documents(Me)
            StandInApplications.Register("Word.Application", Me)
        End Sub

        Private Sub OpenFile(ByVal path As String) Implements IStandInApplication.OpenFile
            Documents.Open(path)
        End Sub

        Public ReadOnly Property ActiveDocument As Document
            Get
                If Active Is Nothing Then Throw New Exception("This command is not available because no document is open.")
                Return Active
            End Get
        End Property

        ''' <summary>The selection of the active document.</summary>
        Public ReadOnly Property Selection As Selection
            Get
                Return New Selection(ActiveDocument)
            End Get
        End Property
    End Class

    ''' <summary>What New Word.ApplicationClass starts: a Word with nothing open.</summary>
    <Global.System.Runtime.InteropServices.ProgId("Word.Application")>
    Partial Public Class ApplicationClass
        Inherits Application
    End Class

    Partial Public Class Documents
        Private ReadOnly app As Application

        Friend Sub New(ByVal app As Application)
            Me.app = app
        End Sub

        ''' <summary>Reads a document file; it becomes the active document, written back at exit if changed.</summary>
        Public Function Open(ByVal FileName As Object) As Document
            Dim doc As New Document(CStr(FileName))
            StandInApplications.Track(doc)
            app.Active = doc
            Return doc
        End Function
    End Class

    Partial Public Class Selection
        Private ReadOnly doc As Document

        Friend Sub New(ByVal doc As Document)
            Me.doc = doc
        End Sub

        ''' <summary>A range at the selection's place.</summary>
        Public ReadOnly Property Range As Range
            Get
                Return doc.Selected.Duplicate()
            End Get
        End Property
    End Class

    Partial Public Class Window
        Public ReadOnly Property View As New View
    End Class

    Partial Public Class View
        Public Property Type As WdViewType = WdViewType.wdPrintView
    End Class

    Public Enum WdViewType
        wdPrintView = 3
    End Enum

End Namespace
