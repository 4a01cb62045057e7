Option Explicit On


Imports Jalvanor.MeasurementDevices
Imports Jalvanor.Datasets.NBM
Imports Jalvanor.Datasets.TS

Partial Friend Class CWordValues
    Inherits CWordBase

#Region "LogosFMeas"
    Private Sub ValuesLFM(ByRef Dataset As Jalvanor.Datasets.NBM.CDataset, ByRef objApp As Object, ByRef objDoc As Object)
        Dim Header As CDatasetHeaderLFM = Dataset.DatasetHeader
        Dim ColumnCaption As String() = CValuesHelpers.GetColumnCaptionStringsLFM(Header)

        Dim SpanCount As Byte()() = Nothing
        Dim ColumnValue As String()() = CValuesHelpers.GetColumnValueStringsLFM(Header, SpanCount)

        'tabs
        Dim tabPos As Single
        ' Bold and tab stops go on the document's last paragraph, where the caption row is then
        ' written.
        Dim lastParagraph As Integer = objDoc.Paragraphs.Count
        Dim range As Object = objDoc.Paragraphs(lastParagraph).Range
        range.Font.Bold = True
        Dim pFormat As Object = range.ParagraphFormat

        ' Alignment 2 is a right-aligned tab in Word. There are six stops at 4.4, 6.9, 9.4, 11.9,
        ' 14.4 and 16.9 cm.
        tabPos = objApp.CentimetersToPoints(4.4)
        pFormat.TabStops.Add(Position:=tabPos, Alignment:=2)
        tabPos = tabPos + objApp.CentimetersToPoints(2.5)
        pFormat.TabStops.Add(Position:=tabPos, Alignment:=2)
        tabPos = tabPos + objApp.CentimetersToPoints(2.5)
        pFormat.TabStops.Add(Position:=tabPos, Alignment:=2)
        tabPos = tabPos + objApp.CentimetersToPoints(2.5)
        pFormat.TabStops.Add(Position:=tabPos, Alignment:=2)
        tabPos = tabPos + objApp.CentimetersToPoints(2.5)
        pFormat.TabStops.Add(Position:=tabPos, Alignment:=2)
        tabPos = tabPos + objApp.CentimetersToPoints(2.5)
        pFormat.TabStops.Add(Position:=tabPos, Alignment:=2)
        pFormat = Nothing
        range = Nothing

        'print header
        Me.ColumnCaptionsHelper(objDoc, ColumnCaption, False, False)

        'print values
        Me.ColumnValuesHelper(objDoc, ColumnValue, False, False, Dataset.CountSubDataset, SpanCount, 1)

    End Sub
#End Region

#Region "LogosFS"
    Private Sub ValuesLFS(ByRef Dataset As Jalvanor.Datasets.NBM.CDataset, ByRef objApp As Object, ByRef objDoc As Object)
        Dim Header As CDatasetHeaderLFS = Dataset.DatasetHeader
        Dim bVertical As Boolean = False

        Dim ColumnCaption As String() = CValuesHelpers.GetColumnCaptionStringsLFS(Header, bVertical)

        Dim SpanCount As Byte()() = Nothing
        Dim ColumnValue As String()() = CValuesHelpers.GetColumnValueStringsLFS(Header, Dataset.SubDatasets, SpanCount, bVertical)

        Dim lastParagraph As Integer = objDoc.Paragraphs.Count
        objDoc.Paragraphs(lastParagraph).Range.Font.Bold = True

        If Header.TempZoomed Then
            'print zoomed dataset
            Dim range As Object = objDoc.Paragraphs(lastParagraph).Range

            ' Word colors are BGR, so 255 is red.
            range.Font.Color = 255
            range.InsertAfter(CDictionary.GetDictionaryEntry("labelDSZoomed"))
            range.InsertParagraphAfter()

            range = Nothing
            ' After InsertParagraphAfter, the zoom note stays in this paragraph, so the caption
            ' goes into the new empty one after it.
            lastParagraph = lastParagraph + 1
        End If

        'print SubDatasets
        Dim range2 As Object = objDoc.Paragraphs(lastParagraph).Range
        ' 10066329 is 0x999999, a gray.
        range2.Font.Color = 10066329
        range2.InsertAfter(CValuesHelpers.GetTableCaptionLFS(Header, Dataset.SubDatasets.Count))
        range2.InsertParagraphAfter()
        ' The second paragraph mark leaves a blank line after the caption, which is why
        ' lastParagraph is recounted instead of incremented.
        range2.InsertParagraphAfter()
        range2 = Nothing

        'tabs
        lastParagraph = objDoc.Paragraphs.Count
        With objDoc.Paragraphs(lastParagraph).Range.Font
            ' -16777216 is Word's automatic color, which undoes the gray and red inherited from
            ' the paragraphs above.
            .Color = -16777216
            .Bold = True
        End With

        Dim pFormat As Object = objDoc.Paragraphs(lastParagraph).Range.ParagraphFormat
        Dim tabPos As Single
        ' A left stop at 1.2 cm and a right stop at 5.2 cm. The vertical layout adds stops at 7.7
        ' and 10.2 cm, and at 12.7 cm when GPS altitude is valid.
        tabPos = objApp.CentimetersToPoints(1.2)
        pFormat.TabStops.Add(Position:=tabPos, Alignment:=0)
        tabPos = tabPos + objApp.CentimetersToPoints(4)
        pFormat.TabStops.Add(Position:=tabPos, Alignment:=2)

        If bVertical Then
            tabPos = tabPos + objApp.CentimetersToPoints(2.5)
            pFormat.TabStops.Add(Position:=tabPos, Alignment:=2)
            tabPos = tabPos + objApp.CentimetersToPoints(2.5)
            pFormat.TabStops.Add(Position:=tabPos, Alignment:=2)

            If Header.HasValidGPSAltitude Then
                tabPos = tabPos + objApp.CentimetersToPoints(2.5)
                pFormat.TabStops.Add(Position:=tabPos, Alignment:=2)
            End If

        End If
        pFormat = Nothing

        'print header
        If bVertical Then
            Me.ColumnValuesHelperWithCaption(objApp, objDoc, ColumnCaption, ColumnValue, True, Header.HasValidGPSAltitude, Dataset.CountSubDataset, SpanCount, 3)
        Else
            Me.ColumnValuesHelperWithCaption(objApp, objDoc, ColumnCaption, ColumnValue, False, False, Dataset.CountSubDataset, SpanCount, 3)
        End If

    End Sub
#End Region

End Class
