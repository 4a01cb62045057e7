' Writes the value table of an XYZ or a MON dataset into a late-bound Word document. Each method
' casts the dataset header to its specific type and gets caption strings, per-row value strings
' and a colour array from CValuesHelpers. It then makes the document's last paragraph bold and
' gives it right-aligned tab stops, before handing captions and values to ColumnCaptionsHelper and
' ColumnValuesHelper.
Partial Friend Class CWordValues
    Inherits CWordBase

	Private Sub ValuesXYZ(ByRef Dataset As Datasets.NBM.CDataset, ByRef objApp As Object, ByRef objDoc As Object)
        Dim aCaption As String()
        Dim aValue()() As String
        Dim aColor()() As Byte = Nothing
        ' CType throws InvalidCastException if the header is not a CDatasetHeaderXYZ, so this
        ' method only suits XYZ datasets.
        Dim locDataSetHeader As Datasets.NBM.CDatasetHeaderXYZ = CType(Dataset.DatasetHeader, Datasets.NBM.CDatasetHeaderXYZ)

        '------------------------------------------------------------------
        aCaption = CValuesHelpers.GetColumnCaptionStringsXYZ(locDataSetHeader)
        ' aColor starts as Nothing; whatever the helper leaves in it is what ColumnValuesHelper
        ' receives.
        aValue = CValuesHelpers.GetColumnValueStringsXYZ(locDataSetHeader, aColor)
        '------------------------------------------------------------------

        Dim iQnt As Integer = objDoc.Paragraphs.Count
        ' Word's Paragraphs collection is 1-based, so index Count is the last paragraph.
        With objDoc.Paragraphs(iQnt).Range
            .Font.Bold = True
            With .ParagraphFormat
                Dim fPos As Single

                ' Alignment 2 is Word's right-aligned tab; the stops fall at 4.4, 7.3, 10.2, 13.1
                ' and 16.0 cm, five columns after the first.
                fPos = objApp.CentimetersToPoints(4.4)
                .TabStops.Add(Position:=fPos, Alignment:=2)
                fPos += objApp.CentimetersToPoints(2.9)
                .TabStops.Add(Position:=fPos, Alignment:=2)
                fPos += objApp.CentimetersToPoints(2.9)
                .TabStops.Add(Position:=fPos, Alignment:=2)
                fPos += objApp.CentimetersToPoints(2.9)
                .TabStops.Add(Position:=fPos, Alignment:=2)
                fPos += objApp.CentimetersToPoints(2.9)
                .TabStops.Add(Position:=fPos, Alignment:=2)

            End With
        End With

		ColumnCaptionsHelper(objDoc, aCaption, False, False)
		ColumnValuesHelper(objDoc, aValue, False, False, Dataset.CountSubDataset, aColor, 1)
	End Sub
    Private Sub ValuesMON(ByRef Dataset As Datasets.NBM.CDataset, ByRef objApp As Object, ByRef objDoc As Object)
        Dim aCaption As String()
        Dim aValue()() As String
        Dim aColor()() As Byte = Nothing
        Dim locDataSetHeader As Datasets.NBM.CDatasetHeaderMON = CType(Dataset.DatasetHeader, Datasets.NBM.CDatasetHeaderMON)

        '------------------------------------------------------------------
        aCaption = CValuesHelpers.GetColumnCaptionStringsMON()
        aValue = CValuesHelpers.GetColumnValueStringsMON(locDataSetHeader, aColor)
        '------------------------------------------------------------------

        Dim iQnt As Integer = objDoc.Paragraphs.Count
        With objDoc.Paragraphs(iQnt).Range
            .Font.Bold = True
            With .ParagraphFormat
                Dim fPos As Single

                ' Four right-aligned stops at 7, 10, 13 and 16 cm leave a wider first column than
                ' the XYZ layout.
                fPos = objApp.CentimetersToPoints(7)
                .TabStops.Add(Position:=fPos, Alignment:=2)
                fPos += objApp.CentimetersToPoints(3)
                .TabStops.Add(Position:=fPos, Alignment:=2)
                fPos += objApp.CentimetersToPoints(3)
                .TabStops.Add(Position:=fPos, Alignment:=2)
                fPos += objApp.CentimetersToPoints(3)
                .TabStops.Add(Position:=fPos, Alignment:=2)


            End With
        End With

        ColumnCaptionsHelper(objDoc, aCaption, False, False)
        ColumnValuesHelper(objDoc, aValue, False, False, Dataset.CountSubDataset, aColor, 1)
    End Sub 'MON


End Class
