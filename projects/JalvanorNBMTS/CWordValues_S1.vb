Imports Jalvanor.Datasets.NBM

Partial Friend Class CWordValues
    Inherits CWordBase

#Region "Values1 table"

    ' 09.04.2013
    ' 25.11.09
    ' 01.09.11
    Private Sub ValuesS1(ByRef Dataset As CDataset, ByRef objApp As Object, ByRef objDoc As Object)

        Dim HeaderLine1 As String()
        Dim ValueLines()() As String
        Dim VB6ValueLines()() As String
        Dim arrTableHead() As String
        Dim VB6TableValues()() As Byte
        Dim VB6TabValueAttributes()() As Byte = Nothing
        Dim TmpString As String
        Dim iPar As Integer
        Dim bHasGPS As Boolean
        Dim splitTab As Single

        Dim oHeader As CDatasetHeaderSPA = Dataset.DatasetHeader

        Dim ColumnCount

        ' GPS columns need the setting switched on, GPS data in the header and more than one
        ' sub-dataset, so a single measurement never gets GPS columns.
        bHasGPS = (CApplicationSettings.GPSDataSubDatasetsVisible And oHeader.HasGPS And Dataset.SubDatasets.Count > 1)

        'Diagrambeschriftung erzeugen (falls vorhanden)
        HeaderLine1 = CValuesHelpers.GetColumnCaptionStringsS1(oHeader, bHasGPS)

        'Spalteninhalt erzeugen
        ValueLines = CValuesHelpers.GetColumnValueStringsS1(oHeader, Dataset.SubDatasets, VB6TabValueAttributes, bHasGPS)

        'Tabellenkopfzeile 1 erzeugen - Datasets ohne GPS, Dataset mit GPS
        If ValueLines.Length = 1 Then
            'NBM - 1 Dataset 
            TmpString = CValuesHelpers.GetTableCaptionS1_1(False)
        Else
            'SpectranSA_POI - ValueLines(0)() = sub dataset 1, ValueLines(1)() = sub dataset GPS info...
            TmpString = CValuesHelpers.GetTableCaptionS1_1(True)
        End If

        'Create a new paragraph at the end of the document.
        iPar = objDoc.Paragraphs.Count
        objDoc.Paragraphs(iPar).Range.Font.Bold = True
        With objDoc.Paragraphs(iPar).Range
            .Font.Color = 10066329

            'Append table caption.
            .InsertAfter(TmpString)

            .InsertParagraphAfter()
            .InsertParagraphAfter()

        End With

        ' The last paragraph holds the table, so the caption's colour is reset here.
        iPar = objDoc.Paragraphs.Count
        With objDoc.Paragraphs(iPar).Range.Font
            .Color = -16777216 'wdColorAutomatic
            .Bold = True
        End With

        With objDoc.Paragraphs(iPar).Range.ParagraphFormat
            'Tabstopp für Indexspalte
            splitTab = objApp.CentimetersToPoints(1.2)
            ' Tab stops add up, at 1.2, 7.8, 10.3, 12.8 and 15.3 cm; Alignment 0 is left and 2 is
            ' right.
            .TabStops.Add(Position:=splitTab, Alignment:=0)

            'Tabstopp für Indexspalte GPS upper
            splitTab += objApp.CentimetersToPoints(6.6)
            .TabStops.Add(Position:=splitTab, Alignment:=2)

            If bHasGPS Then

                'Tabstopp für Indexspalte GPS lower
                splitTab += objApp.CentimetersToPoints(2.5)
                .TabStops.Add(Position:=splitTab, Alignment:=2)

                'Tabstopp für Datum / Uhrzeit GPS und für Altitude
                splitTab += objApp.CentimetersToPoints(2.5)
                .TabStops.Add(Position:=splitTab, Alignment:=2)

                If oHeader.HasValidGPSAltitude Then
                    splitTab += objApp.CentimetersToPoints(2.5)
                    .TabStops.Add(Position:=splitTab, Alignment:=2)
                End If
            End If
        End With

        ' The first table always takes exactly three captions and three values from row 0, so
        ' HeaderLine1 and ValueLines(0) must each hold at least three entries.
        ReDim arrTableHead(2), VB6ValueLines(0)
        ReDim VB6ValueLines(0)(2)

        For iPar = 0 To 2
            arrTableHead(iPar) = HeaderLine1(iPar)
            VB6ValueLines(0)(iPar) = ValueLines(0)(iPar)
        Next iPar

        ReDim VB6TableValues(0)
        ReDim VB6TableValues(0)(0)
        ' Only the first attribute of row 0 is passed on, and VB6TabValueAttributes must have been
        ' filled by GetColumnValueStringsS1 before this.
        VB6TableValues(0)(0) = VB6TabValueAttributes(0)(0)

        'falls beides verfügbar, Kopfdaten schreiben
        Call ColumnCaptionsHelper(objDoc, arrTableHead, False, False)

        'Tabelleninhalt NBM bzw. - Tabellenkopfdaten für ersten Teildatensatz schreiben 
        Call ColumnValuesHelper(objDoc, VB6ValueLines, False, False, 1, VB6TableValues, 2)

        'Für POI: weitere Tabellenzeilen ausschreiben 
        If ValueLines.Length > 1 Then
            Dim j As Integer

            ' The column count of row 1 is used for every later row, so no later row may be
            ' shorter than row 1.
            ColumnCount = ValueLines(1).Length - 1

            ' Row 0 is already in the first table, so only rows 1 to the end are copied: 4 value
            ' lines give 3 rows here.
            ReDim VB6ValueLines(ValueLines.Length - 1 - 1)

            For iPar = 0 To VB6ValueLines.Length - 1
                ReDim VB6ValueLines(iPar)(ColumnCount)
                For j = 0 To ColumnCount
                    VB6ValueLines(iPar)(j) = ValueLines(iPar + 1)(j)
                Next
            Next

            ColumnCount = VB6TabValueAttributes(1).Length - 1

            ' Attributes are shifted by one row the same way and must have as many rows as
            ' ValueLines.
            ReDim VB6TableValues(VB6TabValueAttributes.Length - 1 - 1)

            For iPar = 0 To VB6TableValues.Length - 1
                ReDim VB6TableValues(iPar)(ColumnCount)
                For j = 0 To ColumnCount
                    VB6TableValues(iPar)(j) = VB6TabValueAttributes(iPar + 1)(j)
                Next
            Next

            TmpString = CValuesHelpers.GetTableCaptionS1_2()

            'Create a new paragraph at the end of the document.
            iPar = objDoc.Paragraphs.Count
            objDoc.Paragraphs(iPar).Range.InsertParagraphAfter()

            'Create a new paragraph at the end of the document.
            objDoc.Paragraphs(iPar).Range.InsertParagraphAfter()

            ' The two empty paragraphs inserted after paragraph iPar make iPar + 2 the last one,
            ' which takes the caption.
            iPar = iPar + 2
            objDoc.Paragraphs(iPar).Range.Font.Bold = True
            With objDoc.Paragraphs(iPar).Range
                .Font.Color = 10066329

                'Append table caption.
                .InsertAfter(TmpString)

                .InsertParagraphAfter()
                .InsertParagraphAfter()
            End With

            iPar = objDoc.Paragraphs.Count
            With objDoc.Paragraphs(iPar).Range.Font
                .Color = -16777216 'wdColorAutomatic
                .Bold = True
            End With

            'Für POI weitere Zeilen schreiben
            If bHasGPS Then
                ColumnValuesHelperWithCaption(objApp, objDoc, HeaderLine1, VB6ValueLines, True, oHeader.HasValidGPSAltitude, Dataset.CountSubDataset - 1, VB6TableValues, 2)
            Else
                ColumnValuesHelperWithCaption(objApp, objDoc, HeaderLine1, VB6ValueLines, False, False, Dataset.CountSubDataset - 1, VB6TableValues, 2)
            End If

        End If

    End Sub

#End Region '\Values1 table

End Class
