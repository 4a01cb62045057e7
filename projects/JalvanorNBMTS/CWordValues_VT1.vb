Partial Class CWordValues
	Inherits CWordBase

	' NBM dataset
	Private Sub ValuesT1(ByRef Dataset As Jalvanor.Datasets.NBM.CDataset, ByRef objApp As Object, ByRef objDoc As Object)

		Dim HeaderCaptionStrings As String() = Nothing
		Dim HeaderValueStrings As String()() = Nothing	' String array for all rows
		Dim FlagStringExists As Byte()() = Nothing

		Dim RowLast As Integer
		Dim TempInsertRange As Object

		Dim HasGPS As Boolean
		Dim IsLongresultGraph As Boolean

		Dim Header As Jalvanor.Datasets.NBM.CDatasetHeaderTIM = CType(Dataset.DatasetHeader, Jalvanor.Datasets.NBM.CDatasetHeaderTIM)

		' Position columns need both the setting and GPS data in the header.
		HasGPS = CApplicationSettings.GPSDataSubDatasetsVisible And Header.HasGPS
		IsLongresultGraph = Header.TempGraphResultsDisplay = Jalvanor.Constants.NBM.teNBM.GraphResultsWLAN

		HeaderCaptionStrings = CValuesHelpers.GetColumnCaptionStringsT1(Header, HasGPS)
		HeaderValueStrings = CValuesHelpers.GetColumnValueStringsT1(Header, Dataset.SubDatasets, FlagStringExists, HasGPS)

		' Insert table values 
		RowLast = CInt(objDoc.Paragraphs.Count)
		objDoc.Paragraphs(RowLast).Range.Font.Bold = True

		' Zoomed dataset und zoomed results sind angelegt
		If Header.TempZoomed Then
			TempInsertRange = objDoc.Paragraphs(RowLast).Range
			TempInsertRange.Font.Color = 255
			TempInsertRange.InsertAfter(CDictionary.GetDictionaryEntry("labelDSZoomed"))
			TempInsertRange.InsertParagraphAfter()
			TempInsertRange = Nothing
			' The caption is written into the paragraph after the zoomed notice, so the notice
			' keeps its own red line.
			RowLast += 1
		End If

		' Tabellenüberschrift einfügen
		TempInsertRange = objDoc.Paragraphs(RowLast).Range
		TempInsertRange.Font.Color = 10066329
		TempInsertRange.InsertAfter(CValuesHelpers.GetTableCaptionTIM(Header, Dataset.SubDatasets.Count))
		TempInsertRange.InsertParagraphAfter()
		TempInsertRange.InsertParagraphAfter()
		TempInsertRange = Nothing
		' Recount after the two paragraph marks so the column headings go into the new, empty last
		' paragraph, below the caption.
		RowLast = CInt(objDoc.Paragraphs.Count)

		' Spaltenüberschrift schreiben
		With objDoc.Paragraphs(RowLast).Range.Font
			' Automatic colour, so the headings do not inherit the grey of the caption paragraph.
			.Color = -16777216
			.Bold = True
		End With

		' Tab positions add up. Without WLAN and GPS they fall at 1.2, 5.2, 8.6, 11.7 and 14.8 cm,
		' and GPS adds 17.3, 19.8 and 22.3 cm.
		Dim TabStop As Single
		With objDoc.Paragraphs(RowLast).Range.ParagraphFormat
			TabStop = objApp.CentimetersToPoints(1.2) ' 1. Tab in cm
			.TabStops.Add(Position:=TabStop, Alignment:=0)

			TabStop += objApp.CentimetersToPoints(4) ' Weiterer Tab fuer  nachfolgenden Wert, Index
			.TabStops.Add(Position:=TabStop, Alignment:=1)

			' The WLAN result graph gets one wider column where other graphs get three.
			If IsLongresultGraph Then
				TabStop += objApp.CentimetersToPoints(4) ' Weiterer Tab fuer  nachfolgenden Wert, Index
				.TabStops.Add(Position:=TabStop, Alignment:=2)
			Else
				TabStop += objApp.CentimetersToPoints(3.4)
				.TabStops.Add(Position:=TabStop, Alignment:=2)
				TabStop += objApp.CentimetersToPoints(3.1) ' Weiterer Tab fuer  nachfolgenden Wert, Datum
				.TabStops.Add(Position:=TabStop, Alignment:=2)
				TabStop += objApp.CentimetersToPoints(3.1) ' Weiterer Tab fuer nachfolgenden Wert, Time
				.TabStops.Add(Position:=TabStop, Alignment:=2)
			End If

			If HasGPS Then
				TabStop += objApp.CentimetersToPoints(2.5) ' Weiterer Tab fuer nachfolgenden Werte, lat
				.TabStops.Add(Position:=TabStop, Alignment:=2)
				TabStop += objApp.CentimetersToPoints(2.5) ' Weiterer Tab fuer nachfolgenden Werte, lon
				.TabStops.Add(Position:=TabStop, Alignment:=2)
				' This condition must match the altitude flag passed for the values, or heading
				' and value columns go out of line.
				If Header.HasValidGPSAltitude Then		 ' Falls Altitude nicht angezeigt wird, kein weiterer Tab in der Headerzeile
					TabStop += objApp.CentimetersToPoints(2.5) ' Weiterer Tab fuer nachfolgenden Werte, alt
					.TabStops.Add(Position:=TabStop, Alignment:=2)
				End If
			End If
		End With

		' Tabellenwerte
		If HasGPS Then
			ColumnValuesHelperWithCaption(objApp, objDoc, HeaderCaptionStrings, HeaderValueStrings, True, Header.HasValidGPSAltitude, Dataset.CountSubDataset, FlagStringExists, 3)
		Else
			ColumnValuesHelperWithCaption(objApp, objDoc, HeaderCaptionStrings, HeaderValueStrings, False, False, Dataset.CountSubDataset, FlagStringExists, 3)
		End If
	End Sub
End Class
