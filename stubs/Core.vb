' Stand-in for Office's shared types (Microsoft.Office.Core) that the parts name: the enums
' here; the command bars are in CommandBars.vb.
Namespace Microsoft.Office.Core

    Public Enum MsoTriState
        msoTrue = -1
        msoFalse = 0
        msoCTrue = 1
        msoTriStateMixed = -2
    End Enum

    Public Enum MsoShapeType
        msoShapeTypeMixed = -2
        msoAutoShape = 1
        msoGroup = 6
        msoEmbeddedOLEObject = 7
        msoTextEffect = 15
        msoTextBox = 17
        msoCanvas = 20
        msoDiagram = 21
    End Enum

    Public Enum MsoDiagramType
        msoDiagramVenn = 6
        msoDiagramTarget = 5
    End Enum

    Public Enum MsoHyperlinkType
        msoHyperlinkRange = 0
        msoHyperlinkShape = 1
        msoHyperlinkInlineShape = 2
    End Enum

End Namespace
