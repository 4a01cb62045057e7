Option Strict Off
Option Explicit On

Imports JalvanorGUIShared.NBM.Data
Imports Jalvanor.Datasets.NBM

Partial Friend Class CWordValues
    Inherits CWordBase

    Private Sub ValuesC1(ByRef Dataset As Jalvanor.Datasets.NBM.CDataset, ByRef objApp As Object, ByRef objDoc As Object)
        Dim colCaptionStrings As String()
        Dim colValueStrings As String()()
        Dim imageIndexes As Byte()() = Nothing
        Dim iTemp As Integer
        Dim ShowGPS, ShowAlt As Boolean
        ' DirectCast throws InvalidCastException if the header is not a CDatasetHeaderCON.
        Dim header As CDatasetHeaderCON = DirectCast(Dataset.DatasetHeader, CDatasetHeaderCON)

        ' The GPS columns appear only when the application setting allows GPS sub-dataset data and
        ' this dataset actually carries GPS.
        ShowGPS = (CApplicationSettings.GPSDataSubDatasetsVisible And header.HasGPS)
        ' The altitude column exists only for the ELFstrengthICNIRP2010 store range.
        ShowAlt = (header.StoreRange = Jalvanor.Constants.NBM.teNBM.ELFstrengthICNIRP2010)

        colCaptionStrings = CValuesHelpers.GetColumnCaptionStringsC1(header, ShowAlt, ShowGPS)
        colValueStrings = CValuesHelpers.GetColumnValueStringsC1(header, Dataset.SubDatasets, ShowAlt, imageIndexes, ShowGPS)

        '1. Add Dataset context  (empty tab, zoomed.tab, caption)
        iTemp = objDoc.Paragraphs.Count
        Dim sTemp As String
        Dim fTemp As Single
        objDoc.Paragraphs(iTemp).Range.Font.Bold = True
        If header.TempZoomed Then
            With objDoc.Paragraphs(iTemp).Range
                .Font.Color = 255
                .InsertAfter(CDictionary.GetDictionaryEntry("labelDSZoomed"))
                .InsertParagraphAfter()
            End With
            ' Moves to the paragraph that InsertParagraphAfter created, so the caption does not
            ' share a line with the zoom note.
            iTemp += 1
        End If

        '2. Add table (virt part)
        With objDoc.Paragraphs(iTemp).Range
            ' table header 
            sTemp = CValuesHelpers.GetTableCaptionC1(header)
            If ShowAlt Then
                sTemp &= ControlChars.Tab & CValuesHelpers.GetTableCaptionC1a()
                ' Aligns the second caption part at 8.8 cm.
                .ParagraphFormat.TabStops.Add(Position:=objApp.CentimetersToPoints(8.8), Alignment:=0)
            End If
            .Font.Color = 10066329
            .InsertAfter(sTemp)
            .InsertParagraphAfter()
            ' The second paragraph mark leaves a fresh last paragraph, which is re-read below and
            ' receives the data tab stops.
            .InsertParagraphAfter()
        End With

        ' 3. empty tab
        iTemp = objDoc.Paragraphs.Count
        With objDoc.Paragraphs(iTemp).Range
            ' The new paragraph inherits the caption's 8.8 cm stop, which would misalign the data
            ' columns.
            .ParagraphFormat.TabStops.ClearAll()
            .Font.Color = -16777216
            .Font.Bold = True
        End With

        '4. DATA
        ' empty paragraph
        ' TabStops:
        With objDoc.Paragraphs(iTemp).Range.ParagraphFormat
            ' Stops are cumulative. With GPS but no altitude columns they fall at 1.2, 7.8, 11.2
            ' and 13.7 cm, plus 16.2 cm with GPS altitude.
            fTemp = objApp.CentimetersToPoints(1.2)
            .TabStops.Add(Position:=fTemp, Alignment:=0)
            fTemp += objApp.CentimetersToPoints(6.6) 'Spalte 1: Measurement Position		        [16 characters]
            .TabStops.Add(Position:=fTemp, Alignment:=2)
            If ShowAlt Then
                fTemp += objApp.CentimetersToPoints(1.0) 'Spalte 2: Altitude 	                [5 characters]
                .TabStops.Add(Position:=fTemp, Alignment:=1)
            End If
            If ShowGPS Then
                fTemp += objApp.CentimetersToPoints(3.4)
                .TabStops.Add(Position:=fTemp, Alignment:=2)
                fTemp += objApp.CentimetersToPoints(2.5) 'Spalte 3: GPS		                    [20 characters]
                .TabStops.Add(Position:=fTemp, Alignment:=2)
                If header.HasValidGPSAltitude Then
                    fTemp += objApp.CentimetersToPoints(2.5) 'Spalte 4: Altitude  		        [20 characters]
                    .TabStops.Add(Position:=fTemp, Alignment:=2)
                End If
            End If
        End With

        'table content

        If ShowGPS Then
            ' The branches differ only in the GPS flags. Without GPS, GPS altitude is always
            ' passed as False.
            Me.ColumnValuesHelperWithCaption(objApp, objDoc, colCaptionStrings, colValueStrings, True, header.HasValidGPSAltitude,
                Dataset.CountSubDataset, imageIndexes, 2)
        Else
            Me.ColumnValuesHelperWithCaption(objApp, objDoc, colCaptionStrings, colValueStrings, False, False,
                Dataset.CountSubDataset, imageIndexes, 2)
        End If
    End Sub

    Private Sub ValuesLF3(ByRef Dataset As Jalvanor.Datasets.NBM.CDataset, ByRef objApp As Object, ByRef objDoc As Object)
        Dim colCaptionStrings As String()
        Dim colValueStrings As String()()
        Dim imageIndexes As Byte()() = Nothing
        Dim iTemp As Integer
        Dim sTemp As Single
        Dim header As CDatasetHeaderLF3
        header = DirectCast(Dataset.DatasetHeader, CDatasetHeaderLF3)

        colCaptionStrings = CValuesHelpers.GetColumnCaptionStringsLF3(header)
        colValueStrings = CValuesHelpers.GetColumnValueStringsLF3(header, imageIndexes)

        '1. Add table (virt part)
        iTemp = objDoc.Paragraphs.Count
        With objDoc.Paragraphs(iTemp).Range
            .Font.Bold = True
            ' TabStops:
            With .ParagraphFormat
                ' Six right-aligned stops fall at 4.4, 6.9, 9.4, 11.9, 14.4 and 16.9 cm.
                sTemp = objApp.CentimetersToPoints(4.4)
                .TabStops.Add(Position:=sTemp, Alignment:=2)
                sTemp += objApp.CentimetersToPoints(2.5)
                .TabStops.Add(Position:=sTemp, Alignment:=2)
                sTemp += objApp.CentimetersToPoints(2.5)
                .TabStops.Add(Position:=sTemp, Alignment:=2)
                sTemp += objApp.CentimetersToPoints(2.5)
                .TabStops.Add(Position:=sTemp, Alignment:=2)
                sTemp += objApp.CentimetersToPoints(2.5)
                .TabStops.Add(Position:=sTemp, Alignment:=2)
                sTemp += objApp.CentimetersToPoints(2.5)
                .TabStops.Add(Position:=sTemp, Alignment:=2)
            End With
        End With

        'table content
        Me.ColumnCaptionsHelper(objDoc, colCaptionStrings, False, False)
        Me.ColumnValuesHelper(objDoc, colValueStrings, False, False, Dataset.CountSubDataset, imageIndexes, 1)
    End Sub

End Class
