Imports Jalvanor.Datasets.NBM

''' <summary>
''' Base of the Word report parts (info, values, chart, pictures, measurement parameters). CWord
''' sorts the parts with Comparer by ExportOrder, the position the settings give, and lets each
''' part write its section of the dataset into the document.
''' </summary>
Friend MustInherit Class CWordBase

#Region "Comparer"

    ''' <summary>
    ''' Orders the parts by ExportOrder, lowest first, as CPrintReportBase.Comparer orders the
    ''' printed report.
    ''' </summary>
    Friend Class Comparer
        Implements IComparer(Of CWordBase)

        Public Function Compare(ByVal x As CWordBase, ByVal y As CWordBase) As Integer Implements IComparer(Of CWordBase).Compare
            If x.ExportOrder < y.ExportOrder Then
                Return -1
            End If
            If x.ExportOrder = y.ExportOrder Then
                Return 0
            End If
            Return 1
        End Function
    End Class

#End Region

#Region "Members"

    ''' <summary>
    ''' True until the first section of a document is written. CWord sets it for every new
    ''' document; the first section stays on the first page, below the page header.
    ''' </summary>
    Friend Shared fFirstPage As Boolean

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Position of the part in the document, taken from the application settings.
    ''' </summary>
    Public MustOverride ReadOnly Property ExportOrder() As Integer

    ''' <summary>
    ''' Appends the part's section for the dataset at the end of the document.
    ''' </summary>
    Public MustOverride Sub OpenDataset(ByRef Dataset As CDataset, ByRef objApp As Object, ByRef objDoc As Object)

#End Region

#Region "Protected Methods"

    ''' <summary>
    ''' Starts a section: a page break (a section break when the orientation changes) unless it is
    ''' the first section of the document, then the caption in bold with a line below it. The
    ''' caption's paragraph format is reset on the new last paragraph, which takes the content.
    ''' </summary>
    Protected Sub SectionHeader(ByRef objApp As Object, ByRef objDoc As Object, ByVal Text As String, ByVal NewPage As Boolean, Optional ByVal Landscape As Boolean = False)
        Dim objRange As Object
        Dim objPageSetup As Object
        Dim fLandscapeNow As Boolean

        objPageSetup = objDoc.Sections(objDoc.Sections.Count).PageSetup
        fLandscapeNow = (objPageSetup.Orientation = CWord.wdOrientLandscape)

        If fFirstPage Then
            ' The first page keeps the page header; only its orientation follows the section.
            If fLandscapeNow <> Landscape Then
                If Landscape Then CWord.PageSetupLandscape(objPageSetup) Else CWord.PageSetupPortrait(objPageSetup)
            End If
        ElseIf fLandscapeNow <> Landscape Then
            objRange = objDoc.Paragraphs(objDoc.Paragraphs.Count).Range
            objRange.Collapse(CWord.wdCollapseStart)
            objRange.InsertBreak(CWord.wdSectionBreakNextPage)
            objPageSetup = objDoc.Sections(objDoc.Sections.Count).PageSetup
            If Landscape Then CWord.PageSetupLandscape(objPageSetup) Else CWord.PageSetupPortrait(objPageSetup)
        ElseIf NewPage Then
            objRange = objDoc.Paragraphs(objDoc.Paragraphs.Count).Range
            objRange.Collapse(CWord.wdCollapseStart)
            objRange.InsertBreak(CWord.wdPageBreak)
        End If
        fFirstPage = False

        objRange = objDoc.Paragraphs(objDoc.Paragraphs.Count).Range
        With objRange
            .Font.Name = CWord.FontName
            .Font.Size = 11
            .Font.Bold = True
            .Font.Color = CWord.wdColorAutomatic
            With .ParagraphFormat.Borders(CWord.wdBorderBottom)
                .LineStyle = CWord.wdLineStyleSingle
                .LineWidth = CWord.wdLineWidth050pt
            End With
            .InsertAfter(Text)
            .InsertParagraphAfter()
        End With

        objRange = objDoc.Paragraphs(objDoc.Paragraphs.Count).Range
        With objRange
            .Font.Size = 9
            .Font.Bold = False
            .ParagraphFormat.Borders(CWord.wdBorderBottom).LineStyle = CWord.wdLineStyleNone
            .ParagraphFormat.TabStops.ClearAll()
            .InsertParagraphAfter()
        End With
    End Sub

#End Region

End Class
