#Region "Imports"

Imports Jalvanor.Constants.NBM
Imports Jalvanor.Datasets.NBM

#End Region ' Imports

Partial Friend Class CWordValues
    Inherits CWordBase

    ''' <summary>
    '''     create Word table with values, one column for every SubDataset (channel) 
    ''' </summary>
    ''' <param name="Dataset">measure dataset</param>
    ''' <param name="objApp">pointer to Word application</param>
    ''' <param name="objDoc">pointer to Word document</param>
    Private Sub ValuesHST(ByRef Dataset As Datasets.NBM.CDataset, ByRef objApp As Object, ByRef objDoc As Object)
        Dim intParagraphCount As Integer
        Dim fltTabPosition As Single
        Dim ValueColumnHeadings As String()
        Dim ValueData As String()()
        Dim udtSinglePoints As Byte()() = Nothing
        Dim boolGPSColsExist As Boolean
        Dim boolTempZoomedVersion As Boolean
        Dim hdr As CDatasetHeaderHST
        hdr = DirectCast(Dataset.DatasetHeader, CDatasetHeaderHST)

        ' GPS columns need both the application setting and GPS data in the header.
        boolGPSColsExist = CApplicationSettings.GPSDataSubDatasetsVisible And hdr.HasGPS
        boolTempZoomedVersion = CBool(hdr.TempGraphResultsDisplay = teNBM.ZoomedPoints)

        ValueColumnHeadings = CValuesHelpers.GetColumnCaptionStringsHST(hdr, boolGPSColsExist)
        ValueData = CValuesHelpers.GetColumnValueStringsHST(hdr, Dataset.SubDatasets, udtSinglePoints, boolGPSColsExist)

        intParagraphCount = objDoc.Paragraphs.Count
        objDoc.Paragraphs(intParagraphCount).Range.Font.Bold = True

        If CBool(hdr.TempZoomed) Then
            With objDoc.Paragraphs(intParagraphCount).Range
                ' Word colours are BGR, so 255 is red.
                .Font.Color = 255
                .InsertAfter(CDictionary.GetDictionaryEntry("labelDSZoomed"))
                .InsertParagraphAfter()
            End With
            ' The note added one paragraph, so the caption goes into the new last paragraph.
            intParagraphCount += 1
        End If

        ' insert table caption
        With objDoc.Paragraphs(intParagraphCount).Range
            ' 10066329 is a grey (hex 999999).
            .Font.Color = 10066329
            .InsertAfter(CValuesHelpers.GetTableCaptionHST(hdr, Dataset.SubDatasets.Count))
            ' Two paragraph marks give a blank line after the caption and a fresh last paragraph
            ' for the heading row.
            .InsertParagraphAfter()
            .InsertParagraphAfter()
        End With


        ' the table column tabstops are set so that the values below define the
        ' MAXIMUM position that the text can be written to before wrapping
        intParagraphCount = objDoc.Paragraphs.Count
        With objDoc.Paragraphs(intParagraphCount).Range.Font
            ' -16777216 is Word's automatic colour, which resets the grey and red used above.
            .Color = -16777216
            .Bold = True
        End With

        With objDoc.Paragraphs(intParagraphCount).Range.ParagraphFormat
            ' Tab stops are cumulative. Without zoom and GPS they fall at 1, 5, 8.4, 11.5 and 14.6
            ' cm; with zoom they fall at 1, 5 and 9 cm.
            fltTabPosition = objApp.CentimetersToPoints(1)
            ' In Word's tab alignment values, 0 is left, 1 is centre and 2 is right.
            .TabStops.Add(Position:=fltTabPosition, Alignment:=0)
            fltTabPosition = fltTabPosition + objApp.CentimetersToPoints(4)
            .TabStops.Add(Position:=fltTabPosition, Alignment:=1)
            ' The zoomed version has one right-aligned value column instead of three.
            If boolTempZoomedVersion = True Then
                fltTabPosition = fltTabPosition + objApp.CentimetersToPoints(4)
                .TabStops.Add(Position:=fltTabPosition, Alignment:=2)
            Else
                fltTabPosition = fltTabPosition + objApp.CentimetersToPoints(3.4)
                .TabStops.Add(Position:=fltTabPosition, Alignment:=2)
                fltTabPosition = fltTabPosition + objApp.CentimetersToPoints(3.1)
                .TabStops.Add(Position:=fltTabPosition, Alignment:=2)
                fltTabPosition = fltTabPosition + objApp.CentimetersToPoints(3.1)
                .TabStops.Add(Position:=fltTabPosition, Alignment:=2)

            End If
            If boolGPSColsExist = True Then
                fltTabPosition = fltTabPosition + objApp.CentimetersToPoints(2.5)
                .TabStops.Add(Position:=fltTabPosition, Alignment:=2)
                fltTabPosition = fltTabPosition + objApp.CentimetersToPoints(2.5)
                .TabStops.Add(Position:=fltTabPosition, Alignment:=2)
                ' The altitude tab stop exists only when the altitude is valid, matching the
                ' altitude flag passed below.
                If hdr.HasValidGPSAltitude Then
                    fltTabPosition = fltTabPosition + objApp.CentimetersToPoints(2.5)
                    .TabStops.Add(Position:=fltTabPosition, Alignment:=2)
                End If
            End If
        End With

        If boolGPSColsExist Then
            ColumnValuesHelperWithCaption(objApp, objDoc, _
                                          ValueColumnHeadings, ValueData, _
                                          True, _
                                          hdr.HasValidGPSAltitude, _
                                          Dataset.CountSubDataset, _
                                          udtSinglePoints, 3)
        Else
            ' Without GPS columns, altitude is suppressed even if the header has a valid altitude.
            ColumnValuesHelperWithCaption(objApp, objDoc, _
                                          ValueColumnHeadings, ValueData, _
                                          False, _
                                          False, _
                                          Dataset.CountSubDataset, _
                                          udtSinglePoints, 3)
        End If
    End Sub


End Class
