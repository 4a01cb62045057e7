Imports Jalvanor.Utilities
Imports TorraDor.Utilities

Partial Friend Class CWordValues
    Inherits CWordBase

    Public Sub New()
        MyBase.New()
    End Sub

    Public Overrides ReadOnly Property ExportOrder() As Integer
        Get
            Return CApplicationSettings.PrintReportTableValuesOrder
        End Get
    End Property

#Region "Functions"

    ''' <summary>
    ''' Landscape when GPS sub-datasets are shown for a HF, HF59B or Filter dataset with GPS,
    ''' and always for the two LF types; everything else is portrait.
    ''' </summary>
    Private Function IsLandscape(ByRef Dataset As Jalvanor.Datasets.NBM.CDataset) As Boolean
        If CApplicationSettings.GPSDataSubDatasetsVisible AndAlso (((((Dataset.DatasetHeader.DatasetType = Jalvanor.Constants.NBM.teNBM.HST) Or (Dataset.DatasetHeader.DatasetType = Jalvanor.Constants.NBM.teNBM.TIM)) Or (Dataset.DatasetHeader.DatasetType = Jalvanor.Constants.NBM.teNBM.SPA)) AndAlso Dataset.DatasetHeader.HasGPS)) Then Return True
        If ((Dataset.DatasetHeader.DatasetType = Jalvanor.Constants.NBM.teNBM.LF3) Or (Dataset.DatasetHeader.DatasetType = Jalvanor.Constants.NBM.teNBM.LFM)) Then Return True
        Return False
    End Function

    Public Overrides Sub OpenDataset(ByRef Dataset As Jalvanor.Datasets.NBM.CDataset, ByRef objApp As Object, ByRef objDoc As Object)
        ' With table values switched off, not even the section header is written.
        If Not CApplicationSettings.PrintReportTableValues Then Exit Sub
        Dim bIsLandscape As Object = IsLandscape(Dataset)
        Dim Text As Object = CDictionary.GetDictionaryEntry("TVValuesReportCaption")
        SectionHeader(objApp, objDoc, Text, True, bIsLandscape)
        ' Dispatch uses the fine type, while IsLandscape uses the coarse type. Select Case
        ' does not fall through, so the empty cases above X_1 write only the section header
        ' and no values.
        Select Case Dataset.DatasetHeader.DatasetFineType
            Case Jalvanor.Constants.NBM.teNBM.Cabletester_1
            Case Jalvanor.Constants.NBM.teNBM.Filter
            Case Jalvanor.Constants.NBM.teNBM.HF59B_HF59B
            Case Jalvanor.Constants.NBM.teNBM.Marconi
            Case Jalvanor.Constants.NBM.teNBM.Measureing_Antenna
            Case Jalvanor.Constants.NBM.teNBM.PowerMeter
            Case Jalvanor.Constants.NBM.teNBM.EHP
            Case Jalvanor.Constants.NBM.teNBM.N1
                ValuesN1(Dataset, objApp, objDoc)
            Case Jalvanor.Constants.NBM.teNBM.XYZ
                ValuesXYZ(Dataset, objApp, objDoc)
            Case Jalvanor.Constants.NBM.teNBM.MON
                ValuesMON(Dataset, objApp, objDoc)
            Case Jalvanor.Constants.NBM.teNBM.HST
                ValuesHST(Dataset, objApp, objDoc)
            Case Jalvanor.Constants.NBM.teNBM.S1
                ValuesS1(Dataset, objApp, objDoc)
            Case Jalvanor.Constants.NBM.teNBM.T1
                ValuesT1(Dataset, objApp, objDoc)
            Case Jalvanor.Constants.NBM.teNBM.C1
                ValuesC1(Dataset, objApp, objDoc)
            Case Jalvanor.Constants.NBM.teNBM.LF3
                ValuesLF3(Dataset, objApp, objDoc)
            Case Jalvanor.Constants.NBM.teNBM.LFM
                ValuesLFM(Dataset, objApp, objDoc)
            Case Jalvanor.Constants.NBM.teNBM.LFS
                ValuesLFS(Dataset, objApp, objDoc)
            Case Jalvanor.Constants.NBM.teNBM.LFP
                ValuesLFST(Dataset, objApp, objDoc)
            Case Jalvanor.Constants.NBM.teNBM.LFT
                ValuesLFT(Dataset, objApp, objDoc)
            Case Jalvanor.Constants.NBM.teNBM.WPH
                ValuesWPH_WPH2(Dataset, objApp, objDoc, False)
            Case Jalvanor.Constants.NBM.teNBM.WPH2
                ValuesWPH_WPH2(Dataset, objApp, objDoc, True)
            Case Jalvanor.Constants.NBM.teNBM.WPV
                ValuesWPV(Dataset, objApp, objDoc)
            Case Jalvanor.Constants.NBM.teNBM.DC3_FIR
                ValuesDC3(Dataset, objApp, objDoc)
            Case Jalvanor.Constants.NBM.teNBM.DC3_FFT
                ValuesDC3(Dataset, objApp, objDoc)
            Case Jalvanor.Constants.NBM.teNBM.DCT_FIR
                ValuesDCT(Dataset, objApp, objDoc)
            Case Jalvanor.Constants.NBM.teNBM.DCT_FFT
                ValuesDCT(Dataset, objApp, objDoc)
        End Select
    End Sub

    Private Sub ColumnCaptionsHelper(ByRef objDoc As Object, _
                        ByRef Captions() As String, _
                        ByVal GPSData As Boolean, _
                        ByVal ValidGPSHeight As Boolean)
        Dim I As Integer
        ' Last caption index; with GPS data but no valid height the final caption is dropped,
        ' matching the value helpers.
        Dim NoColumns As Integer = Captions.Length - 1
        If GPSData And Not ValidGPSHeight Then NoColumns = NoColumns - 1
        ' Captions are appended to the document's last paragraph; the new paragraph made after
        ' them receives the rows.
        Dim Paragraphindex As Integer = objDoc.Paragraphs.Count
        With objDoc.Paragraphs(Paragraphindex).Range
            For I = 0 To NoColumns
                .InsertAfter(Captions(I))
                If I < NoColumns Then .InsertAfter(CCWord.GetCharacterString(CCWord.CharacterCode.ddCharacterCodeTab))
            Next
            'Absatz erzeugen
            .InsertParagraphAfter()
        End With
        ' Uses the index captured before InsertParagraphAfter, so only the caption line is
        ' underlined.
        objDoc.Paragraphs(Paragraphindex).Range.Font.Underline = True

    End Sub

    Private Sub ColumnValuesHelper(ByRef objDoc As Object, _
                                ByRef Values()() As String, _
                                ByVal GPSData As Boolean, _
                                ByVal ValidGPSHeight As Boolean, _
                                ByVal NoSubs As Integer, _
                                ByRef SignalStatus()() As Byte, _
                                ByVal SSOffset As Integer)
        Dim J As Integer
        Dim K As Integer
        Dim Text As String
        Dim NoColumns As Integer
        Dim SS As Object
        ' An empty table writes nothing, captions included, and does not advance the progress.
        If Values.Length = 0 Then Exit Sub
        ' The column count comes from the first row, so every row must have at least that many
        ' entries.
        NoColumns = Values(0).Length - 1
        If GPSData And Not ValidGPSHeight Then NoColumns = NoColumns - 1
        ' Sub-datasets without a row are counted up front so progress ends at NoSubs, e.g. 10
        ' sub-datasets and 7 rows add 3 here and 7 in the loop.
        CWord.ProgressBox.ExportedImportedItems += (NoSubs - Values.Length)
        Dim ParagraphIndex As Integer = objDoc.Paragraphs.Count
        With objDoc.Paragraphs(ParagraphIndex).Range
            For J = 0 To Values.Length - 1
                For K = 0 To NoColumns
                    Text = Values(J)(K)
                    If K < NoColumns Then Text = Text & vbTab
                    .InsertAfter(Text)
                    ' SSOffset maps value column K to status index K - SSOffset; columns
                    ' outside the status array are never coloured. Status 2 is shown in red.
                    If Not SignalStatus Is Nothing AndAlso (K >= SSOffset And (K - SSOffset) < SignalStatus(J).Length) AndAlso SignalStatus(J)(K - SSOffset) = 2 Then
                        If K < NoColumns Then
                            ' The range ends with the paragraph mark, so the inserted text
                            ' lies just before it; the trailing tab of a non-last column is
                            ' excluded from the colouring.
                            SS = (objDoc.Range(.End - 1 - Text.Length, .End - 2))
                        Else
                            SS = (objDoc.Range(.End - 1 - Text.Length, .End - 1))
                        End If
                        SS.Font.Color = 255
                        SS = Nothing
                    End If
                Next
                'Absatz erzeugen
                .InsertParagraphAfter()
                CWord.ProgressBox.ExportedImportedItems += 1
            Next
        End With
    End Sub

    Private Sub ColumnValuesHelperWithCaption(ByRef objApp As Object, _
                        ByRef objDoc As Object, _
                            ByRef Captions() As String, _
                                ByRef Values()() As String, _
                                    ByVal GPSData As Boolean, _
                                        ByVal ValidGPSHeight As Boolean, _
                                            ByVal NoSubs As Integer, _
                                                ByRef SignalStatus()() As Byte, _
                                                    ByVal SSOffset As Integer)
        Dim J As Integer
        Dim K As Integer
        Dim Text As String
        Dim NoColumns As Integer
        Dim SS As Object
        Dim StartSP As Integer
        Dim EndSP As Integer
        If Values.Length = 0 Then Exit Sub
        NoColumns = Values(0).Length - 1
        If GPSData And Not ValidGPSHeight Then NoColumns = NoColumns - 1
        ' Same progress accounting as ColumnValuesHelper; captions are written only once rows
        ' exist.
        CWord.ProgressBox.ExportedImportedItems += (NoSubs - Values.Length)
        ColumnCaptionsHelper(objDoc, Captions, GPSData, ValidGPSHeight)
        Dim ParagraphIndex As Integer = objDoc.Paragraphs.Count
        With objDoc.Paragraphs(ParagraphIndex).Range
            For J = 0 To Values.Length - 1
                For K = 0 To NoColumns
                    Text = Values(J)(K)
                    If K < NoColumns Then Text = Text & vbTab
                    .InsertAfter(Text)
                    If Not SignalStatus Is Nothing AndAlso (K >= SSOffset And (K - SSOffset) < SignalStatus(J).Length) AndAlso SignalStatus(J)(K - SSOffset) = 2 Then
                        If K < NoColumns Then
                            SS = (objDoc.Range(.End - 1 - Text.Length, .End - 2))
                        Else
                            SS = (objDoc.Range(.End - 1 - Text.Length, .End - 1))
                        End If
                        SS.Font.Color = 255
                        SS = Nothing
                    End If
                Next
                ' Selection information is read before and after the paragraph is added; a
                ' change is taken as a page break and the captions are repeated.
                StartSP = objApp.Selection.Information(4)
                'Absatz erzeugen
                .InsertParagraphAfter()
                EndSP = objApp.Selection.Information(4)
                ' No repeated captions after the last row, so no caption line is left without
                ' values.
                If StartSP <> EndSP And J < Values.Length - 1 Then
                    ColumnCaptionsHelper(objDoc, Captions, GPSData, ValidGPSHeight)
                End If
                CWord.ProgressBox.ExportedImportedItems += 1
            Next
        End With
    End Sub

    Private Sub ValuesN1(ByRef Dataset As Jalvanor.Datasets.NBM.CDataset, ByRef objApp As Object, ByRef objDoc As Object)
        Dim ColumnCaptions() As String
        Dim ColumnValues()() As String
        Dim SignalStatus()() As Byte = Nothing
        ' The header must be a CDatasetHeaderNOR, otherwise CType raises an
        ' InvalidCastException.
        Dim Header As Jalvanor.Datasets.NBM.CDatasetHeaderNOR = CType(Dataset.DatasetHeader, Jalvanor.Datasets.NBM.CDatasetHeaderNOR)
        ColumnCaptions = CValuesHelpers.GetColumnCaptionStringsN1(Header)
        ColumnValues = CValuesHelpers.GetColumnValueStringsN1(Header, SignalStatus)
        Dim ParagraphIndex As Integer = objDoc.Paragraphs.Count
        ' Bold and the 7 cm tab stop are set on the last paragraph before the captions and
        ' rows are inserted into it.
        With objDoc.Paragraphs(ParagraphIndex).Range
            .Font.Bold = True
            .ParagraphFormat.TabStops.Add(Position:=objApp.CentimetersToPoints(7.0), Alignment:=2)
        End With
        ColumnCaptionsHelper(objDoc, ColumnCaptions, False, False)
        ' Status index 0 belongs to value column 1, so the first column is never coloured.
        ColumnValuesHelper(objDoc, ColumnValues, False, False, Dataset.CountSubDataset, SignalStatus, SSOffset:=1)
    End Sub

#End Region ' Functions

End Class
