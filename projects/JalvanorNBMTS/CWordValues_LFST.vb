Option Strict Off
Option Explicit On

Imports Jalvanor.Datasets.NBM
Imports Jalvanor.Datasets.NBM.DatasetIF
Imports Word = Microsoft.Office.Interop.Word
Imports NBMBase.EnumList

Partial Friend Class CWordValues
	Inherits Jalvanor.NBM_TS.CWordBase
	
	Private Sub ValuesLFST(ByRef Dataset As Jalvanor.Datasets.NBM.CDataset, ByRef objApp As Object, ByRef objDoc As Object)
		Dim ColumnCaptions() As String
		Dim ColumnValues()() As String
		Dim cG()() As Byte = Nothing
		Dim nLastParagraph As Integer
		Dim bMoverFarNear As Boolean
		Dim DatasetHeader As CDatasetHeaderLFST = Dataset.DatasetHeader
		Dim TabPosition As Single

		bMoverFarNear = False
		
		ColumnCaptions = CValuesHelpers.GetColumnCaptionStringsLFST(DatasetHeader, bMoverFarNear)
		ColumnValues = CValuesHelpers.GetColumnValueStringsLFST(DatasetHeader, Dataset.SubDatasets, cG, bMoverFarNear)
		
		nLastParagraph = objDoc.Paragraphs.Count
		
		'Ueberschrift Tabelle fett
		objDoc.Paragraphs(nLastParagraph).Range.Font.Bold = True
		
		If DatasetHeader.TempZoomed Then
			With objDoc.Paragraphs(nLastParagraph).Range
				.Font.Color = RGB(255, 0, 0)
				.InsertAfter(CDictionary.GetDictionaryEntry("labelDSZoomed"))
				.InsertParagraphAfter()
			End With
			' The notice took the current paragraph, so the caption goes into the new paragraph
			' that follows it.
			nLastParagraph = nLastParagraph + 1
		End If
		
		With objDoc.Paragraphs(nLastParagraph).Range
			.Font.Color = RGB(153, 153, 153)
			.InsertAfter(CValuesHelpers.GetTableCaptionLFST(DatasetHeader, Dataset.SubDatasets.Count))
			.InsertParagraphAfter()
			' Two paragraph marks leave a blank line under the caption and a fresh last paragraph
			' for the table.
			.InsertParagraphAfter()
		End With
		
		' Re-read the count because the inserts above added paragraphs.
		nLastParagraph = objDoc.Paragraphs.Count
		
		'Ueberschrift auf schwarz ändern
		With objDoc.Paragraphs(nLastParagraph).Range.Font
			' The new paragraph inherits the caption's grey, so the colour is set back to
			' automatic.
			.Color = Word.WdColor.wdColorAutomatic
			.Bold = True
		End With
		
		'Tabulatoren für die Tabelle festlegen auf ganze Zeile unten
		With objDoc.Paragraphs(nLastParagraph).Range.ParagraphFormat
			' Stops are cumulative: 1.2 cm left-aligned, then right-aligned at 5.2 cm and 8.3 cm,
			' then 10.8, 13.3 and 15.8 cm.
			TabPosition = objApp.CentimetersToPoints(1.2)
			.TabStops.Add(Position:=TabPosition, Alignment:=0)
			TabPosition = TabPosition + objApp.CentimetersToPoints(4)
			.TabStops.Add(Position:=TabPosition, Alignment:=2)
			TabPosition = TabPosition + objApp.CentimetersToPoints(3.1)
			.TabStops.Add(Position:=TabPosition, Alignment:=2)
			
			If bMoverFarNear Then
				TabPosition = TabPosition + objApp.CentimetersToPoints(2.5)
				.TabStops.Add(Position:=TabPosition, Alignment:=2)
				TabPosition = TabPosition + objApp.CentimetersToPoints(2.5)
				.TabStops.Add(Position:=TabPosition, Alignment:=2)
				' The altitude column exists only alongside the two-position columns.
				If DatasetHeader.HasValidGPSAltitude Then
					TabPosition = TabPosition + objApp.CentimetersToPoints(2.5)
					.TabStops.Add(Position:=TabPosition, Alignment:=2)
				End If
			End If
		End With
		
		'Spalten aufteilen auf verschiedene Großzellen
		If bMoverFarNear Then
			ColumnValuesHelperWithCaption(objApp, objDoc, ColumnCaptions, ColumnValues, True, DatasetHeader.HasValidGPSAltitude, Dataset.CountSubDataset, cG, 3)
		Else
			ColumnValuesHelperWithCaption(objApp, objDoc, ColumnCaptions, ColumnValues, False, False, Dataset.CountSubDataset, cG, 3)
		End If
	End Sub
End Class
