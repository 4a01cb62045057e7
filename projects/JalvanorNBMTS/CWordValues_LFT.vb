Imports Jalvanor.Datasets.NBM
Partial Friend Class CWordValues
    Inherits CWordBase

    Private Sub ValuesLFT(ByRef Dataset As CDataset, ByRef objApp As Object, ByRef objDoc As Object)

        Dim objRange As Object
        Dim objFormat As Object
        Dim ColumnCaptions() As String
        Dim OpCoordinates()() As String
        Dim i As Integer
        Dim sngTabPos As Single
        Dim bShowGPSData As Boolean
        Dim GPSData()() As Byte = Nothing 'array to store GPS position for positions/chart

        With CType(Dataset.DatasetHeader, CDatasetHeaderLFT)
            'Are there GPS data and shall they be shown in the values table?
            bShowGPSData = (CApplicationSettings.GPSDataSubDatasetsVisible And .HasGPS)

            ColumnCaptions = CValuesHelpers.GetColumnCaptionStringsLFT(CType(Dataset.DatasetHeader, CDatasetHeaderLFT), bShowGPSData)
            OpCoordinates = CValuesHelpers.GetColumnValueStringsLFT(CType(Dataset.DatasetHeader, CDatasetHeaderLFT), Dataset.SubDatasets, GPSData, bShowGPSData)

            ' Start on the document's last paragraph; the notice and caption are appended from
            ' there.
            i = objDoc.Paragraphs.Count()
            objDoc.Paragraphs(i).Range.Font.Bold = True
            If .TempZoomed = True Then
                objRange = objDoc.Paragraphs(i).Range
                ' Word colour values are BGR, so &HFF is red.
                objRange.Font.Color = &HFF
                objRange.InsertAfter(CDictionary.GetDictionaryEntry("labelDSZoomed"))
                objRange.InsertParagraphAfter()
                objRange = Nothing
                ' Move to the paragraph just inserted so the caption follows the notice instead of
                ' overwriting its formatting.
                i = i + 1
            End If


            'International
            objRange = objDoc.Paragraphs(i).Range
            objRange.Font.Color = &H999999
            objRange.InsertAfter(CValuesHelpers.GetTableCaptionLFT(CType(Dataset.DatasetHeader, CDatasetHeaderLFT), Dataset.SubDatasets.Count))
            objRange.InsertParagraphAfter()
            ' Two paragraph marks leave a blank line and a fresh last paragraph, which the next
            ' count picks up for the headings.
            objRange.InsertParagraphAfter()
            objRange = Nothing

            'Set caption for the field strength value section
            i = objDoc.Paragraphs.Count()
            With objDoc.Paragraphs(i).Range.Font
                ' &HFF000000 is Word's automatic colour, resetting the grey from the caption.
                .Color = &HFF000000
                .Bold = True
            End With

            'Set tab stops, first tabstop w/o GPS data
            objFormat = objDoc.Paragraphs(i).Range.ParagraphFormat
            ' Tab stops are cumulative: 1.2, 7.7 and 10.9 cm, then 13.4, 15.9 and 18.4 cm with GPS
            ' and altitude. Alignment 0 is left and 2 is right.
            sngTabPos = CSng(objApp.CentimetersToPoints(1.2))
            objFormat.TabStops.Add(Position:=sngTabPos, Alignment:=0)
            sngTabPos = CSng(sngTabPos + objApp.CentimetersToPoints(6.5))
            objFormat.TabStops.Add(Position:=sngTabPos, Alignment:=2)
            sngTabPos = CSng(sngTabPos + objApp.CentimetersToPoints(3.2))
            objFormat.TabStops.Add(Position:=sngTabPos, Alignment:=2)
            If bShowGPSData = True Then
                'Add tab stops for GPS-data
                sngTabPos = CSng(sngTabPos + objApp.CentimetersToPoints(2.5))
                objFormat.TabStops.Add(Position:=sngTabPos, Alignment:=2)
                sngTabPos = CSng(sngTabPos + objApp.CentimetersToPoints(2.5))
                objFormat.TabStops.Add(Position:=sngTabPos, Alignment:=2)
                ' Add the altitude tab only when altitude is valid, matching the altitude flag
                ' passed at the call below.
                If .HasValidGPSAltitude = True Then
                    sngTabPos = CSng(sngTabPos + objApp.CentimetersToPoints(2.5))
                    objFormat.TabStops.Add(Position:=sngTabPos, Alignment:=2)
                End If
            End If
            objFormat = Nothing

        End With

        If bShowGPSData = True Then
            ColumnValuesHelperWithCaption(objApp, objDoc, ColumnCaptions, OpCoordinates, True, CType(Dataset.DatasetHeader, CDatasetHeaderLFT).HasValidGPSAltitude,
                                          Dataset.CountSubDataset, GPSData, 2)

        Else
            ColumnValuesHelperWithCaption(objApp, objDoc, ColumnCaptions, OpCoordinates, False, False, Dataset.CountSubDataset, GPSData, 2)

        End If

    End Sub
End Class
