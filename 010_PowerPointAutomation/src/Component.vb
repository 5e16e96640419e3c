' Converts text in an open PowerPoint presentation from the fonts listed in a mapping file to
' Unicode text, and reports progress and errors to the Automation form. LoadFontList must run
' first: it fills HSFontList, which ifKhmerfont, generateFontName and generatesize all read.
' Convert walks every slide, the slide master and each notes page. It hands each shape to
' ConvertInShape, going through ConvertRecus for groups. ConvertInShape finds runs with SLength
' and rewrites them through ConvertToUnicode. The module-level fields are shared state between
' these calls, and every loop polls terminator so a cancel stops work between characters or
' shapes.
Imports Microsoft.Office.Interop
Imports System.IO


Module Component

    ''' <summary>
    ''' Cancel flag. Every conversion routine checks it after yielding with DoEvents and returns
    ''' early once it is True.
    ''' </summary>
    Public terminator As Boolean = False

    Public Browse_Status As Boolean
    Public hasActiveApplication As Boolean
    Public hasActivePresentation As Boolean
    Public myApp As PowerPoint.Application
    Public myPresent As PowerPoint.Presentation
    Public trimmedFontName As String
    ''' <summary>
    ''' Converter that turns a run's text into Unicode text; ConvertInShape passes it the current
    ''' fontgroup.
    ''' </summary>
    Public ConvertToUnicode As LaoConversionAss.LaoConversion
    ''' <summary>
    ''' Scratch strings shared by every branch of ConvertInShape: the run's text before conversion
    ''' and after it.
    ''' </summary>
    Public strFSNonUnicode As String
    Public strFSUnicode As String
    ''' <summary>
    ''' Group of the font last matched by ifKhmerfont. ConvertInShape reads it right after that
    ''' call, so the two must stay in that order.
    ''' </summary>
    Public fontgroup As Integer
    ''' <summary>
    ''' Keyed by trimmed font name; each value is a FontProperties entry loaded by LoadFontList.
    ''' </summary>
    Friend HSFontList As Hashtable

    'manage presentation
    Public Function GetIndexOf(ByVal pPreName As String) As Integer
        Dim i As Integer
        For i = 1 To myApp.Presentations.Count
            If myApp.Presentations.Item(i).FullName.ToString = pPreName Then
                Return i
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Same exact FullName comparison as GetIndexOf, reduced to a yes/no answer.
    ''' </summary>
    Public Function ExistsPresentation(ByVal pPreName As String) As Boolean
        Dim i As Integer
        For i = 1 To myApp.Presentations.Count
            If myApp.Presentations.Item(i).FullName.ToString = pPreName Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Drives the whole conversion of myPresent. Shapes on each slide, then the master, then that
    ''' slide's notes page go to ConvertInShape, and the progress bar advances one step per slide.
    ''' Success and failure both clear the two path boxes on the form.
    ''' </summary>
    Public Sub Convert(ByRef pForm As Automation)
        If terminator Then Exit Sub
        Dim j, i As Integer
        Dim PowerPointShape As PowerPoint.Shape
        Dim percent As Double
        Dim increment As Double = 0
        ' The progress step is 1000 divided by the slide count, so with 4 slides each slide adds
        ' 250.
        increment += myPresent.Slides.Count
        increment = 1000 / increment
        Try


            For j = 1 To myPresent.Slides.Count
                For i = 1 To myPresent.Slides.Item(j).Shapes.Count
                    PowerPointShape = myPresent.Slides.Item(j).Shapes.Item(i)
                    ' Group shapes are recursed into, because their members are reached only
                    ' through GroupItems; every other slide shape goes straight to ConvertInShape,
                    ' which does its own type checks.
                    If PowerPointShape.Type = Microsoft.Office.Core.MsoShapeType.msoGroup Then
                        ConvertRecus(PowerPointShape.GroupItems)
                    Else
                        ConvertInShape(PowerPointShape)
                    End If
                    Application.DoEvents()
                    If terminator Then Exit Sub
                Next
                ' This loop sits inside the slide loop, so master shapes are visited again on
                ' every slide pass. A run already converted carries its mapped font name and only
                ' matches again if that name is itself a key in HSFontList.
                For i = 1 To myPresent.SlideMaster.Shapes.Count
                    PowerPointShape = myPresent.SlideMaster.Shapes.Item(i)
                    ' Embedded OLE objects are skipped. Only shapes that can hold text, tables,
                    ' WordArt or diagrams are passed on.
                    If PowerPointShape.Type <> Microsoft.Office.Core.MsoShapeType.msoEmbeddedOLEObject Then
                        If PowerPointShape.HasTextFrame = Microsoft.Office.Core.MsoTriState.msoTrue Then
                            ConvertInShape(PowerPointShape)
                        ElseIf PowerPointShape.HasTable = Microsoft.Office.Core.MsoTriState.msoTrue Then
                            ConvertInShape(PowerPointShape)
                        ElseIf PowerPointShape.Type = Microsoft.Office.Core.MsoShapeType.msoTextEffect Then
                            ConvertInShape(PowerPointShape)
                        Else
                            Try
                                ' Reading HasDiagramNode can throw on some shape types, so the
                                ' check is wrapped and a failure simply skips the shape.
                                If PowerPointShape.HasDiagramNode = Microsoft.Office.Core.MsoTriState.msoTrue Then
                                    ConvertInShape(PowerPointShape)
                                End If
                            Catch ex As Exception
                                'just pass by, this shape has no diagramnode
                            End Try
                        End If
                    End If
                    Application.DoEvents()
                    If terminator Then Exit Sub
                Next
                ' Notes-page shapes get the same filtering as the master shapes.
                For i = 1 To myPresent.Slides.Item(j).NotesPage.Shapes.Count
                    PowerPointShape = myPresent.Slides.Item(j).NotesPage.Shapes.Item(i)
                    If PowerPointShape.Type <> Microsoft.Office.Core.MsoShapeType.msoEmbeddedOLEObject Then
                        If PowerPointShape.HasTextFrame = Microsoft.Office.Core.MsoTriState.msoTrue Then
                            ConvertInShape(PowerPointShape)
                        ElseIf PowerPointShape.HasTable = Microsoft.Office.Core.MsoTriState.msoTrue Then
                            ConvertInShape(PowerPointShape)
                        ElseIf PowerPointShape.Type = Microsoft.Office.Core.MsoShapeType.msoTextEffect Then
                            ConvertInShape(PowerPointShape)
                        Else
                            Try
                                If PowerPointShape.HasDiagramNode = Microsoft.Office.Core.MsoTriState.msoTrue Then
                                    ConvertInShape(PowerPointShape)
                                End If
                            Catch ex As Exception
                                'just pass by, this shape has no diagramnode
                            End Try
                        End If
                    End If
                    Application.DoEvents()
                    If terminator Then Exit Sub
                Next
                percent += increment
                ' percent is a Double assigned to an integer property and is rounded. With 3
                ' slides the bar reads 333, 667 and then 1000.
                pForm.PBar.Value = percent
                Application.DoEvents()
                If terminator Then Exit Sub
            Next
            ' Forces the bar to its full 1000 so accumulated rounding never leaves it short.
            pForm.PBar.Value = 1000


            MsgBox("The process has been successfully completed.", MsgBoxStyle.Information, "PAN Localization Laos")
            pForm.txtBrowse.Text = ""
            pForm.txtSaveAs.Text = ""
        Catch ex As Exception
            ' Any failure in the walk ends the run, shows the exception source and resets the
            ' convert button caption.
            MsgBox(ex.Message & vbNewLine & "Exception Source: " & ex.Source, MsgBoxStyle.Critical, "PAN Localization Laos")
            pForm.txtBrowse.Text = ""
            pForm.txtSaveAs.Text = ""
            pForm.btnConvert.Text = "To Unicode"
        End Try
    End Sub

    'funciton get length of text string
    Public Function SLength(ByVal pTextRange As PowerPoint.TextRange, ByVal pIndexFrom As Integer) As Integer
        ' When cancelled, the function returns the default 0.
        If terminator Then Exit Function
        ' A paragraph break (vbCr) or tab is always a run of its own, so conversion never crosses a
        ' paragraph or tab stop.
        If pTextRange.Characters(pIndexFrom, 1).Text = vbCr Or _
        pTextRange.Characters(pIndexFrom, 1).Text = vbTab Then
            Return 1
        End If

        Dim ptext As PowerPoint.TextRange
        Dim pfontname As String
        Dim othername As String
        Dim pgroup As String
        ' Holds Bold, Italic, Underline, Superscript and Subscript of the first character, in that
        ' order, for comparison with later characters.
        Dim pstyle(5) As Microsoft.Office.Core.MsoTriState

        Dim pfcolor As Integer
        Dim charpos As Integer

        pfontname = pTextRange.Characters(pIndexFrom, 1).Font.Name
        pfcolor = pTextRange.Characters(pIndexFrom, 1).Font.Color.RGB
        pstyle(0) = pTextRange.Characters(pIndexFrom, 1).Font.Bold
        pstyle(1) = pTextRange.Characters(pIndexFrom, 1).Font.Italic
        pstyle(2) = pTextRange.Characters(pIndexFrom, 1).Font.Underline
        pstyle(3) = pTextRange.Characters(pIndexFrom, 1).Font.Superscript
        pstyle(4) = pTextRange.Characters(pIndexFrom, 1).Font.Subscript
        charpos = pIndexFrom
        ' A run starting on the last character is one character long.
        If pIndexFrom = pTextRange.Length Then
            Return 1
        End If
        othername = pfontname
        ' Mapped name of the first character's font; a later character whose mapped name differs
        ' ends the run.
        pgroup = generateFontName(pTextRange.Characters(charpos, 1).Font.Name)
        charpos = pIndexFrom + 1
        Do While charpos <= pTextRange.Length
            ptext = pTextRange.Characters(charpos, 1)
            If ptext.Text = vbCr Or _
            ptext.Text = vbTab Then
                Return charpos - pIndexFrom
            End If
            If generateFontName(ptext.Font.Name) <> pgroup Then
                Return charpos - pIndexFrom
            End If
            If ptext.Font.Name <> othername Then
                Return charpos - pIndexFrom
            End If
            ' pfcolor holds the first character's colour. Any change in colour, bold, italic,
            ' underline, superscript or subscript ends the run.
            If ptext.Font.Color.RGB <> pfcolor Or _
            ptext.Font.Bold <> pstyle(0) Or _
            ptext.Font.Italic <> pstyle(1) Or _
            ptext.Font.Underline <> pstyle(2) Or _
            ptext.Font.Superscript <> pstyle(3) Or _
            ptext.Font.Subscript <> pstyle(4) Then
                Return charpos - pIndexFrom
            End If
            charpos += 1
            Application.DoEvents()
            If terminator Then Exit Function
        Loop
        ' Reached when no boundary is found, so the run covers the rest of the text: with length
        ' 10 and start 7 that is 4 characters.
        Return pTextRange.Length - pIndexFrom + 1
    End Function

    ''' <summary>
    ''' Returns the replacement font name for pfontname after trimming, or the trimmed name itself
    ''' when it has no entry in HSFontList. It yields to the UI first because it is called once per
    ''' character inside long loops.
    ''' </summary>
    Public Function generateFontName(ByVal pfontname As String) As String
        System.Windows.Forms.Application.DoEvents()
        pfontname = pfontname.Trim
        If HSFontList.ContainsKey(pfontname) = True Then
            ' The hashtable value is an untyped object, so .name is resolved at run time against
            ' FontProperties.
            Return HSFontList.Item(pfontname).name
        Else
            Return pfontname
        End If
    End Function

    'recus through all shapes
    Public Sub ConvertRecus(ByRef pGroupItem As PowerPoint.GroupShapes)
        If terminator Then Exit Sub
        Dim i As Integer
        For i = 1 To pGroupItem.Count
            If pGroupItem.Item(i).Type = Microsoft.Office.Core.MsoShapeType.msoGroup Then
                ConvertRecus(pGroupItem.Item(i).GroupItems)
            Else
                ConvertInShape(pGroupItem.Item(i))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the new font size for a converted run, based on its first character: the current
    ''' size times the font's sizefactor. A 20 pt run with factor 1.2 becomes 24 pt. Fonts not in
    ''' the list keep their size.
    ''' </summary>
    Public Function generatesize(ByVal ptextrange As PowerPoint.TextRange) As Single
        If terminator Then Exit Function
        Dim checkfont As String
        Dim checksize As Single
        checkfont = Microsoft.VisualBasic.Left(ptextrange.Characters(1, 1).Font.Name, 4)
        checksize = ptextrange.Characters(1, 1).Font.Size
        ' Also stored in the shared trimmedFontName field as a side effect of the size lookup.
        trimmedFontName = ptextrange.Characters(1, 1).Font.Name.Trim
        If HSFontList.ContainsKey(trimmedFontName) Then
            Return checksize * HSFontList.Item(trimmedFontName).sizefactor
        Else
            Return checksize
        End If

    End Function

    'convert text in shape
    Public Sub ConvertInShape(ByRef pshape As PowerPoint.Shape)

        If terminator Then Exit Sub
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim m As Integer
        Dim ptext As PowerPoint.TextRange
        Dim ctext As PowerPoint.TextRange
        Dim check As Integer
        Dim ck As Boolean = False

        Try
            If pshape.Type = Microsoft.Office.Core.MsoShapeType.msoEmbeddedOLEObject Then
                Exit Sub
            End If

            If pshape.Type = Microsoft.Office.Core.MsoShapeType.msoTextEffect Then
                ' WordArt carries a single font for all its text, so the whole text is converted
                ' and the font swapped in one step.
                If ifKhmerfont(pshape.TextEffect.FontName) Then
                    strFSNonUnicode = pshape.TextEffect.Text
                    strFSUnicode = ConvertToUnicode.Convert2Unicode(strFSNonUnicode, fontgroup)
                    pshape.TextEffect.Text = strFSUnicode
                    pshape.TextEffect.FontName = generateFontName(pshape.TextEffect.FontName)
                End If
                Exit Sub
            End If

            If pshape.HasTextFrame Then
                'convert text frame 
                j = 1
                k = pshape.TextFrame.TextRange.Length
                Do While j <= k
                    ptext = pshape.TextFrame.TextRange.Characters(j, 1)
                    ' ifKhmerfont also sets fontgroup, which Convert2Unicode uses on the next
                    ' lines.
                    If ifKhmerfont(ptext.Font.Name) Then
                        ck = True

                        ' ctext spans the whole run SLength measured, so the converted text
                        ' replaces every character of it at once.
                        check = SLength(pshape.TextFrame.TextRange, j)
                        ctext = pshape.TextFrame.TextRange.Characters(j, check)
                        strFSNonUnicode = ctext.Text
                        strFSUnicode = ConvertToUnicode.Convert2Unicode(strFSNonUnicode, fontgroup)
                        ' Size and font names are set from ptext, the run's first character,
                        ' before the text is replaced, so they are read from the old font.
                        ctext.Font.Size = generatesize(ptext)
                        ctext.Font.Name = generateFontName(ptext.Font.Name)
                        ctext.Font.NameComplexScript = generateFontName(ptext.Font.Name)
                        ctext.Text = strFSUnicode
                        ' Moves j to the last character of the inserted text; the j + 1 below then
                        ' lands just after it. If j=5 and the new text has 3 characters, j becomes
                        ' 7 and then 8.
                        j = j + strFSUnicode.Length - 1
                        ' The text length may have grown or shrunk with the replacement, so the
                        ' loop bound is refreshed.
                        k = pshape.TextFrame.TextRange.Length
                    End If
                    j = j + 1
                    Application.DoEvents()
                    If terminator Then Exit Sub
                Loop
                ' Line spacing is set to 1.5 lines only when at least one run in this frame was
                ' converted.
                If ck = True Then
                    pshape.TextFrame.TextRange.ParagraphFormat.SpaceWithin = 1.5
                End If
                Exit Sub
                'end convert text frame
            ElseIf pshape.HasTable Then
                'convert table
                For m = 1 To pshape.Table.Rows.Count
                    For i = 1 To pshape.Table.Columns.Count
                        j = 1
                        k = pshape.Table.Cell(m, i).Shape.TextFrame.TextRange.Length
                        Do While j <= k
                            ptext = pshape.Table.Cell(m, i).Shape.TextFrame.TextRange.Characters(j, 1)
                            If ifKhmerfont(ptext.Font.Name) Then
                                ck = True
                                check = SLength(pshape.Table.Cell(m, i).Shape.TextFrame.TextRange, j)
                                ctext = pshape.Table.Cell(m, i).Shape.TextFrame.TextRange.Characters(j, check)
                                strFSNonUnicode = ctext.Text
                                strFSUnicode = ConvertToUnicode.Convert2Unicode(strFSNonUnicode, fontgroup)
                                ctext.Font.Size = generatesize(ptext)
                                ctext.Font.Name = generateFontName(ptext.Font.Name)
                                ctext.Font.NameComplexScript = generateFontName(ptext.Font.Name)
                                ctext.Text = strFSUnicode
                                j = j + strFSUnicode.Length - 1
                                k = pshape.Table.Cell(m, i).Shape.TextFrame.TextRange.Length

                            End If
                            j = j + 1
                            Application.DoEvents()
                            If terminator Then Exit Sub
                        Loop
                        If ck = True Then
                            pshape.Table.Cell(m, i).Shape.TextFrame.TextRange.ParagraphFormat.SpaceWithin = 1.5
                            ck = False
                        End If
                    Next
                Next
                Exit Sub
                'end convert table
            Else
                'convert diagram
                Try
                    If pshape.HasDiagram Then
                        ' Venn and target diagrams expose node text through TextShape; every other
                        ' diagram type is read through the node's Shape.
                        If (pshape.Diagram.Type = Microsoft.Office.Core.MsoDiagramType.msoDiagramVenn Or pshape.Diagram.Type = Microsoft.Office.Core.MsoDiagramType.msoDiagramTarget) Then
                            For i = 1 To pshape.Diagram.Nodes.Count
                                j = 1
                                k = pshape.Diagram.Nodes.Item(i).TextShape.TextFrame.TextRange.Length
                                Do While j <= k
                                    ptext = pshape.Diagram.Nodes.Item(i).TextShape.TextFrame.TextRange.Characters(j, 1)
                                    If ifKhmerfont(ptext.Font.Name) Then
                                        ck = True
                                        check = SLength(pshape.Diagram.Nodes.Item(i).TextShape.TextFrame.TextRange, j)
                                        ctext = pshape.Diagram.Nodes.Item(i).TextShape.TextFrame.TextRange.Characters(j, check)
                                        strFSNonUnicode = ctext.Text
                                        strFSUnicode = ConvertToUnicode.Convert2Unicode(strFSNonUnicode, fontgroup)
                                        ctext.Font.Size = generatesize(ptext)
                                        ctext.Font.Name = generateFontName(ptext.Font.Name)
                                        ctext.Font.NameComplexScript = generateFontName(ptext.Font.Name)
                                        ctext.Text = strFSUnicode
                                        j = j + strFSUnicode.Length - 1
                                        k = pshape.Diagram.Nodes.Item(i).TextShape.TextFrame.TextRange.Length

                                    End If
                                    j = j + 1
                                    Application.DoEvents()
                                    If terminator Then Exit Sub
                                Loop
                                If ck = True Then
                                    pshape.Diagram.Nodes.Item(i).TextShape.TextFrame.TextRange.ParagraphFormat.SpaceWithin = 1.5
                                    ck = False
                                End If
                            Next
                        Else
                            For i = 1 To pshape.Diagram.Nodes.Count
                                j = 1
                                k = pshape.Diagram.Nodes.Item(i).Shape.TextFrame.TextRange.Length
                                Do While j <= k

                                    ptext = pshape.Diagram.Nodes.Item(i).Shape.TextFrame.TextRange.Characters(j, 1)
                                    If ifKhmerfont(ptext.Font.Name) Then
                                        ck = True
                                        check = SLength(pshape.Diagram.Nodes.Item(i).Shape.TextFrame.TextRange, j)
                                        ctext = pshape.Diagram.Nodes.Item(i).Shape.TextFrame.TextRange.Characters(j, check)
                                        strFSNonUnicode = ctext.Text
                                        strFSUnicode = ConvertToUnicode.Convert2Unicode(strFSNonUnicode, fontgroup)
                                        ctext.Font.Size = generatesize(ptext)
                                        ctext.Font.Name = generateFontName(ptext.Font.Name)
                                        ctext.Font.NameComplexScript = generateFontName(ptext.Font.Name)
                                        ctext.Text = strFSUnicode
                                        j = j + strFSUnicode.Length - 1
                                        k = pshape.Diagram.Nodes.Item(i).Shape.TextFrame.TextRange.Length

                                    End If
                                    j = j + 1
                                    Application.DoEvents()
                                    If terminator Then Exit Sub
                                Loop
                                If ck = True Then
                                    pshape.Diagram.Nodes.Item(i).Shape.TextFrame.TextRange.ParagraphFormat.SpaceWithin = 1.5
                                    ck = False
                                End If
                            Next
                        End If
                    End If

                Catch ex As Exception
                    ' there is a trouble with this part of code(with som unknow shape)
                End Try
                'end convert diagram
            End If
        Catch ex As Exception
            ' Any other failure ends the program outright with End, unless a cancel is already in
            ' progress.
            If terminator = False Then
                MsgBox("Active presentation is closed or corupted," & vbCrLf & _
                "Please try again.", MsgBoxStyle.Critical, "Power Point Lao Standardization")
                End
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Reports whether the trimmed font name is a key in HSFontList and, when it is, stores that
    ''' font's group in the shared fontgroup. When cancelled, or after showing a lookup error, it
    ''' returns the default False.
    ''' </summary>
    Public Function ifKhmerfont(ByVal parfontname As String) As Boolean
        parfontname = parfontname.Trim
        If terminator Then Exit Function
        Try
            If HSFontList.ContainsKey(parfontname) Then
                fontgroup = HSFontList.Item(parfontname).group
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Builds HSFontList from mapping\FontType.dat, resolved against the current working directory.
    ''' Each line reads key=name=sizefactor=group. Blank lines and lines starting with #, ; or ' are
    ''' skipped. For a repeated key the first line wins. A data line with fewer than four fields, or
    ''' a non-numeric factor or group, throws.
    ''' </summary>
    Public Sub LoadFontList()
        Dim reader As New StreamReader(("mapping\FontType.dat"))
        Dim strLine As String
        Dim arr(3) As String
        Dim fp As FontProperties
        Dim i As Integer = 0
        HSFontList = New Hashtable
        Do While reader.Peek >= 0
            strLine = reader.ReadLine
            arr = strLine.Split("=")
            If IsNothing(arr) = False Then
                If arr(0).Trim.Length > 0 Then
                    If arr(0).Trim.Chars(0) <> "#" And _
                        arr(0).Trim().Chars(0) <> ";" And _
                         arr(0).Trim().Chars(0) <> "'" Then
                        If HSFontList.ContainsKey(arr(0).Trim()) = False Then
                            fp.name = arr(1).Trim
                            fp.sizefactor = arr(2).Trim
                            fp.group = arr(3).Trim
                            ' FontProperties is a structure, so Add stores a copy, and the reset
                            ' below gives the next entry fresh values.
                            HSFontList.Add(arr(0).Trim, fp)
                            fp = New FontProperties
                        End If
                    End If
                End If
            End If
        Loop
        reader.Close()
    End Sub

    ''' <summary>
    ''' One mapping entry: replacement font name, factor applied to the font size, and the group
    ''' number handed to the converter.
    ''' </summary>
    Private Structure FontProperties
        Dim name As String
        Dim sizefactor As Double
        Dim group As Integer
    End Structure

End Module
