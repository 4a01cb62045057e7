Imports Jalvanor.Constants.NBM
Imports Jalvanor.Constants
Imports Jalvanor.Datasets.NBM
Imports Jalvanor.DataTools.NBM

''' <summary>
''' Excel writer for value datasets. It picks a layout per dataset fine type and writes captions
''' with units, then the value rows, while the export decimal separator is in effect.
''' </summary>
Friend Class CExcelValues
    Inherits CExcelBase

    Private m_strDecSep As String

    ''' <summary>
    ''' The separator is kept and applied at the start of every OpenDataset call.
    ''' </summary>
    Public Sub New(ByVal DecSep As String)
        m_strDecSep = DecSep
    End Sub

    ''' <summary>
    ''' Swaps process-wide formatting state for the duration of one dataset. The value-string
    ''' helpers read the shared NumberFormatInfo and the three conversion delegates, so they must be
    ''' replaced before any Get*ValueStrings call and restored afterwards. Otherwise later on-screen
    ''' formatting would keep the export decimal separator.
    ''' </summary>
    Public Overrides Sub OpenDataset(ByRef Dataset As CDataset, ByRef objSheet As Object, ByRef CurrRow As Integer)
        Dim nfi As System.Globalization.NumberFormatInfo
        Dim oldTriadValueToString As CSharedObjects.TriadValueToStringDelegate
        Dim oldPercentValueToString As CSharedObjects.PercentValueToStringDelegate
        Dim oldFreqToVariableTriadStringEHP As CSharedObjects.FreqToVariableTriadStringEHPDelegate
        'set the number formatting info: use the export decimal separator
        nfi = CSharedObjects.NumberFormatInfo
        ' A new NumberFormatInfo starts culture-independent. Only the decimal separator is
        ' changed, so every other number setting follows the invariant defaults while exporting.
        CSharedObjects.NumberFormatInfo = New System.Globalization.NumberFormatInfo()
        CSharedObjects.NumberFormatInfo.NumberDecimalSeparator = m_strDecSep
        oldTriadValueToString = CSharedObjects.TriadValueToString
        oldPercentValueToString = CSharedObjects.PercentValueToString
        oldFreqToVariableTriadStringEHP = CSharedObjects.FreqToVariableTriadStringEHP
        'assign the export methods
        CSharedObjects.TriadValueToString = AddressOf CSharedObjects.TriadValueExportToString
        CSharedObjects.PercentValueToString = AddressOf CSharedObjects.PercentValueExportToString
        CSharedObjects.FreqToVariableTriadStringEHP = AddressOf CSharedObjects.FreqToVariableTriadStringExportEHP
        Try

        ' A fine type with no matching Case writes nothing, but the formatting state below is
        ' still restored.
        Select Case Dataset.DatasetHeader.DatasetFineType
            Case teNBM.N1
                OpenDatasetN1(Dataset, objSheet, CurrRow)
            Case teNBM.XYZ
                OpenDatasetXYZ(Dataset, objSheet, CurrRow)
            Case teNBM.MON
                OpenDatasetMON(Dataset, objSheet, CurrRow)
            Case teNBM.HST
                OpenDatasetHST(Dataset, objSheet, CurrRow)
            Case teNBM.S1
                OpenDatasetS1(Dataset, objSheet, CurrRow)
            Case teNBM.T1
                OpenDatasetT1(Dataset, objSheet, CurrRow)
            Case teNBM.C1
                OpenDatasetC1(Dataset, objSheet, CurrRow)
            Case teNBM.LF3
                OpenDatasetLF3(Dataset, objSheet, CurrRow)
            Case teNBM.LFM
                OpenDatasetLFM(Dataset, objSheet, CurrRow)
            Case teNBM.LFS
                OpenDatasetLFS(Dataset, objSheet, CurrRow)
            Case teNBM.LFP
                OpenDatasetLFST(Dataset, objSheet, CurrRow)
            Case teNBM.LFT
                OpenDatasetLFT(Dataset, objSheet, CurrRow)
            Case teNBM.WPV
                OpenDatasetWPV(Dataset, objSheet, CurrRow)
            Case teNBM.WPH
                ' Plain WPH and WPH-with-GPS share one writer. Only the sub-dataset GPS flag
                ' differs.
                OpenDatasetWPH(Dataset, objSheet, CurrRow, False)
            Case teNBM.WPH2
                OpenDatasetWPH(Dataset, objSheet, CurrRow, True)
            Case teNBM.DC3_FIR
                OpenDatasetDC3(Dataset, objSheet, CurrRow)
            Case teNBM.DC3_FFT
                ' The GPS variants of DC3 and DCT use the same writer as the plain type. The
                ' header's own HasGPS decides the GPS columns.
                OpenDatasetDC3(Dataset, objSheet, CurrRow)
            Case teNBM.DCT_FIR
                OpenDatasetDCT(Dataset, objSheet, CurrRow)
            Case teNBM.DCT_FFT
                OpenDatasetDCT(Dataset, objSheet, CurrRow)
        End Select
        Finally
        'reset the delegate functions
        CSharedObjects.NumberFormatInfo = nfi
        CSharedObjects.TriadValueToString = oldTriadValueToString
        CSharedObjects.PercentValueToString = oldPercentValueToString
        CSharedObjects.FreqToVariableTriadStringEHP = oldFreqToVariableTriadStringEHP
        End Try

    End Sub

    ''' <summary>
    ''' Returns the unit with a leading space and brackets, ready to append to a caption, e.g. "
    ''' [unit]". A shaped probe always gets the EHP probe unit instead of the header's TempUnit.
    ''' </summary>
    Private Function GetUnitString(ByRef dsh As CDatasetHeader) As String
        Dim strT As String

        strT = " ["
        If dsh.IsShapedProbe Then
            strT &= CSharedObjects.GetUnitString(teNBM.UnitEHPProbe)
        Else
            strT &= CSharedObjects.GetUnitString(dsh.TempUnit)
        End If
        strT &= "]"

        Return strT
    End Function
    ''' <summary>
    ''' Same bracketed form as GetUnitString, but for the frequency unit, which depends on the
    ''' header's Span.
    ''' </summary>
    Private Function GetUnitStringForFreqEHP(ByRef dsh As CDatasetHeader) As String
        Dim strT As String

        strT = " [" & CSharedObjects.GetUnitStringForFreqEHP(dsh.Span) & "]"
        Return strT

    End Function

    ''' <summary>
    ''' Writes table entries and then the remaining captions into one heading row, followed by one
    ''' row per value array. The ByRef CurrRow is advanced past everything written.
    ''' </summary>
    Private Sub OpenDatasetHelper03(ByRef astrTable() As String, _
                                    ByRef astrCaptions() As String, _
                                    ByRef astrValues()() As String, _
                                    ByRef objSheet As Object, _
                                    ByRef CurrRow As Integer, _
                                    ByVal HasDateTime As Boolean, _
                                    ByVal NoSubs As Integer)

        Dim i, j As Integer
        Dim EndRow, StartCol, EndCol As Integer
        Dim dt As Date


        EndRow = CurrRow
        StartCol = 0
        EndCol = 0
        For j = 0 To astrTable.Length - 1
            objSheet.Cells(EndRow, j + 1).Value = astrTable(j)
        Next
        ' After the loop, j equals astrTable.Length. Captions are then written from that index on,
        ' in the columns right of the table entries on the same row. For example, with 2 table
        ' entries, captions 0 and 1 are never written and caption 2 lands in column 3.
        EndCol = j
        For j = EndCol To astrCaptions.Length - 1
            objSheet.Cells(EndRow, j + 1).Value = astrCaptions(j)
        Next

        ' Adds the sub datasets that produced no row. Together with the +1 per written row, the
        ' counter always advances by exactly NoSubs. For example, NoSubs 10 with 8 rows gives +2
        ' and then 8 × +1.
        CExcel.ProgressBox.ExportedImportedItems += NoSubs - astrValues.Length

        For Each StrArray As String() In astrValues
            EndRow += 1
            For j = 0 To StrArray.Length - 1
                If (HasDateTime And j = 1) Then
                    ' With HasDateTime, column index 1 must hold text in DateAndTimeFormat.
                    ' ParseExact throws on anything else, which stops the export partway.
                    dt = Date.ParseExact(StrArray(1), CApplicationSettings.DateAndTimeFormat, CSharedObjects.DateTimeFormatInfo)
                    ' Stored as an OLE Automation serial number so the cell holds a real date
                    ' value. NumberFormat only controls how Excel shows it.
                    objSheet.Cells(EndRow, j + 1).Value = dt.ToOADate()
                    objSheet.Cells(EndRow, j + 1).NumberFormat = "m/d/yyyy h:mm:ss"
                Else
                    objSheet.Cells(EndRow, j + 1).Value = StrArray(j)
                End If
            Next
            CExcel.ProgressBox.ExportedImportedItems += 1
        Next

        'AutoFit the respective columns
        For i = 2 To astrCaptions.Length
            objSheet.Columns(i).AutoFit()

        Next

        ' The caption row is at CurrRow and the values follow directly below it, so CurrRow moves
        ' to the first free row. For example, with CurrRow 5 and 3 rows, captions go in 5, values
        ' in 6–8, and CurrRow becomes 9. With no rows it becomes 6.
        CurrRow = CurrRow + astrValues.Length + 1

    End Sub

    ''' <summary>
    ''' Writes a three-row block of label/value pairs first, so astrTable needs at least 6 entries.
    ''' The caption row and the value rows follow below it.
    ''' </summary>
    Private Sub OpenDatasetHelper02(ByRef astrTable() As String, _
                                    ByRef astrCaptions() As String, _
                                    ByRef astrValues()() As String, _
                                    ByRef objSheet As Object, _
                                    ByRef CurrRow As Integer, _
                                    ByVal HasDateTime As Boolean, _
                                    ByVal NoSubs As Integer)

        Dim i, j As Integer
        Dim EndRow, StartCol, EndCol As Integer
        Dim dt As Date


        EndRow = CurrRow
        StartCol = 0
        EndCol = 0

        ' Write U Table as inverse table
        objSheet.Cells(EndRow, 1).Value = astrTable(0)
        objSheet.Cells(EndRow, 2).Value = astrTable(1)
        EndRow += 1
        objSheet.Cells(EndRow, 1).Value = astrTable(2)
        objSheet.Cells(EndRow, 2).Value = astrTable(3)
        EndRow += 1
        objSheet.Cells(EndRow, 1).Value = astrTable(4)
        objSheet.Cells(EndRow, 2).Value = astrTable(5)
        EndRow += 1
        ' CurrRow is moved to the caption row here, so the final update counts from below the pair
        ' block. For example, starting at 1, the pairs fill rows 1–3, captions go in row 4, and n
        ' values end with CurrRow = 5 + n.
        CurrRow = EndRow

        For j = 0 To astrCaptions.Length - 1
            objSheet.Cells(EndRow, j + 1).Value = astrCaptions(j)
        Next

        CExcel.ProgressBox.ExportedImportedItems += NoSubs - astrValues.Length

        For Each StrArray As String() In astrValues
            EndRow += 1
            For j = 0 To StrArray.Length - 1
                objSheet.Cells(EndRow, j + 1).Value = StrArray(j)
                ' Right-align second column (Time UT)
                If (j = 1) Then
                    ' -4152 is Excel's right-alignment constant. The late-bound sheet object has
                    ' no named enum available here.
                    objSheet.Cells(EndRow, j + 1).HorizontalAlignment = -4152
                End If
            Next
            CExcel.ProgressBox.ExportedImportedItems += 1
        Next

        'AutoFit the respective columns
        For i = 1 To astrCaptions.Length
            objSheet.Columns(i).AutoFit()
        Next

        CurrRow = CurrRow + astrValues.Length + 1

    End Sub

    ''' <summary>
    ''' Writes a caption row and one row per value array starting at CurrRow. Column index 1 is
    ''' converted to an Excel date when HasDateTime is set.
    ''' </summary>
    Private Sub OpenDatasetHelper01(ByRef astrCaptions() As String, _
                                    ByRef astrValues()() As String, _
                                    ByRef objSheet As Object, _
                                    ByRef CurrRow As Integer, _
                                    ByVal HasDateTime As Boolean, _
                                    ByVal NoSubs As Integer)

        Dim i, j As Integer
        Dim EndRow As Integer
        Dim dt As Date

        EndRow = CurrRow

        For j = 0 To astrCaptions.Length - 1
            objSheet.Cells(EndRow, j + 1).Value = astrCaptions(j)
        Next

        CExcel.ProgressBox.ExportedImportedItems += NoSubs - astrValues.Length

        For Each StrArray As String() In astrValues
            EndRow += 1
            For j = 0 To StrArray.Length - 1
                If (HasDateTime And j = 1) Then
                    dt = Date.ParseExact(StrArray(1), CApplicationSettings.DateAndTimeFormat, CSharedObjects.DateTimeFormatInfo)
                    objSheet.Cells(EndRow, j + 1).Value = dt.ToOADate()
                    objSheet.Cells(EndRow, j + 1).NumberFormat = "m/d/yyyy h:mm:ss"
                Else
                    objSheet.Cells(EndRow, j + 1).Value = StrArray(j)
                End If
            Next
            CExcel.ProgressBox.ExportedImportedItems += 1
        Next

        'AutoFit the respective columns
        For i = 2 To astrCaptions.Length
            objSheet.Columns(i).AutoFit()

        Next

        CurrRow = CurrRow + astrValues.Length + 1

    End Sub

    ''' <summary>
    ''' Same layout as OpenDatasetHelper01, but every cell except the date column is right-aligned.
    ''' </summary>
    Private Sub OpenDatasetHelper01Var01(ByRef astrCaptions() As String, _
                                         ByRef astrValues()() As String, _
                                         ByRef objSheet As Object, _
                                         ByRef CurrRow As Integer, _
                                         ByVal HasDateTime As Boolean, _
                                         ByVal NoSubs As Integer)

        Dim i, j As Integer
        Dim EndRow As Integer
        Dim dt As Date

        EndRow = CurrRow

        For j = 0 To astrCaptions.Length - 1
            objSheet.Cells(EndRow, j + 1).Value = astrCaptions(j)
        Next

        CExcel.ProgressBox.ExportedImportedItems += NoSubs - astrValues.Length

        For Each StrArray As String() In astrValues
            EndRow += 1
            For j = 0 To StrArray.Length - 1
                If (HasDateTime And j = 1) Then
                    dt = Date.ParseExact(StrArray(1), CApplicationSettings.DateAndTimeFormat, CSharedObjects.DateTimeFormatInfo)
                    objSheet.Cells(EndRow, j + 1).Value = dt.ToOADate()
                    objSheet.Cells(EndRow, j + 1).NumberFormat = "m/d/yyyy h:mm:ss"
                Else
                    ' Alignment is set per cell, so only the written cells are affected, not whole
                    ' columns.
                    objSheet.Cells(EndRow, j + 1).HorizontalAlignment = -4152
                    objSheet.Cells(EndRow, j + 1).Value = StrArray(j)
                End If
            Next
            CExcel.ProgressBox.ExportedImportedItems += 1
        Next

        'AutoFit the respective columns
        For i = 2 To astrCaptions.Length
            objSheet.Columns(i).AutoFit()

        Next

        CurrRow = CurrRow + astrValues.Length + 1

    End Sub


    Private Sub OpenDatasetN1(ByRef Dataset As CDataset, ByRef objSheet As Object, ByRef CurrRow As Integer)
        Dim dsh As CDatasetHeaderNOR
        Dim fHasGPS As Boolean
        Dim astrColumnCaptions() As String
        Dim astrColumnValues()() As String

        dsh = DirectCast(Dataset.DatasetHeader, CDatasetHeaderNOR)

        'retrieve the column captions and values
        fHasGPS = dsh.HasGPS
        astrColumnCaptions = CValuesHelpers.GetColumnCaptionStringsN1(dsh, fHasGPS)
        astrColumnValues = CValuesHelpers.GetColumnValueStringsN1(dsh, fHasGPS)
        astrColumnCaptions(1) += GetUnitString(dsh)

        OpenDatasetHelper01(astrColumnCaptions, astrColumnValues, objSheet, CurrRow, False, Dataset.CountSubDataset)
    End Sub
    Private Sub OpenDatasetXYZ(ByRef Dataset As CDataset, ByRef objSheet As Object, ByRef CurrRow As Integer)
        Dim dsh As CDatasetHeaderXYZ
        Dim fHasGPS As Boolean
        Dim astrColumnCaptions() As String
        Dim astrColumnValues()() As String
        Dim strUnit As String
        Dim i As Integer

        dsh = DirectCast(Dataset.DatasetHeader, CDatasetHeaderXYZ)

        'retrieve the column captions and values
        fHasGPS = dsh.HasGPS
        astrColumnCaptions = CValuesHelpers.GetColumnCaptionStringsXYZ(dsh, fHasGPS)
        astrColumnValues = CValuesHelpers.GetColumnValueStringsXYZ(dsh, fHasGPS)
        strUnit = GetUnitString(dsh)
        'add the unit strings
        For i = 1 To 5
            astrColumnCaptions(i) += strUnit
        Next
        OpenDatasetHelper01(astrColumnCaptions, astrColumnValues, objSheet, CurrRow, False, Dataset.CountSubDataset)
    End Sub

    Private Sub OpenDatasetMON(ByRef Dataset As CDataset, ByRef objSheet As Object, ByRef CurrRow As Integer)
        Dim dsh As CDatasetHeaderMON
        Dim fHasGPS As Boolean
        Dim astrColumnCaptions() As String
        Dim astrColumnValues()() As String
        Dim strUnit As String
        Dim i As Integer

        dsh = DirectCast(Dataset.DatasetHeader, CDatasetHeaderMON)

        'retrieve the column captions and values
        fHasGPS = dsh.HasGPS
        astrColumnCaptions = CValuesHelpers.GetColumnCaptionStringsMON(fHasGPS)
        astrColumnValues = CValuesHelpers.GetColumnValueStringsMON(dsh, fHasGPS)
        strUnit = GetUnitString(dsh)
        'add the unit strings
        For i = 1 To 4
            astrColumnCaptions(i) += strUnit
        Next
        OpenDatasetHelper01(astrColumnCaptions, astrColumnValues, objSheet, CurrRow, False, Dataset.CountSubDataset)
    End Sub
    Private Sub OpenDatasetHST(ByRef Dataset As CDataset, ByRef objSheet As Object, ByRef CurrRow As Integer)
        Dim dsh As CDatasetHeaderHST
        Dim fHasGPS As Object
        Dim astrColumnCaptions() As String
        Dim astrColumnValues()() As String
        Dim strUnit As String
        Dim i As Integer
        Dim NoAxes As Integer

        dsh = DirectCast(Dataset.DatasetHeader, CDatasetHeaderHST)

        'retrieve the column captions and values
        fHasGPS = dsh.HasGPS
        astrColumnCaptions = CValuesHelpers.GetColumnCaptionStringsHST(dsh, fHasGPS)
        astrColumnValues = CValuesHelpers.GetColumnValueStringsHST(dsh, Dataset.SubDatasets, fHasGPS)
        strUnit = GetUnitString(dsh)

        ' Without a graph-results display only caption 3 carries the field unit. Otherwise
        ' captions 3 to 5 do. The caption array therefore needs at least NoAxes + 1 entries.
        If dsh.TempGraphResultsDisplay = teTempGraphResultsDisplayHST.None Then
            NoAxes = 3
        Else
            NoAxes = 5
        End If

        'add the unit strings
        For i = 3 To NoAxes
            astrColumnCaptions(i) += strUnit
        Next

        OpenDatasetHelper01(astrColumnCaptions, astrColumnValues, objSheet, CurrRow, True, Dataset.CountSubDataset)
    End Sub
    Private Sub OpenDatasetS1(ByRef Dataset As CDataset, ByRef objSheet As Object, ByRef CurrRow As Integer)
        Dim dsh As CDatasetHeaderSPA
        Dim fHasGPS As Boolean
        Dim astrColumnCaptions() As String
        Dim astrColumnValues()() As String

        dsh = DirectCast(Dataset.DatasetHeader, CDatasetHeaderSPA)
        fHasGPS = dsh.HasGPS
        'retrieve the column captions and values
        astrColumnCaptions = CValuesHelpers.GetColumnCaptionStringsS1(dsh, fHasGPS)
        astrColumnValues = CValuesHelpers.GetColumnValueStringsS1(dsh, Dataset.SubDatasets, fHasGPS)
        'add the unit strings
        astrColumnCaptions(2) += GetUnitString(dsh)
        'ms to UTC fix
        If (astrColumnValues.Length > 1) Then
            astrColumnValues(0)(0) = astrColumnValues(0)(0).Replace("-", "--")
        End If

        OpenDatasetHelper01(astrColumnCaptions, astrColumnValues, objSheet, CurrRow, True, Dataset.CountSubDataset)

    End Sub

    Private Sub OpenDatasetT1(ByRef Dataset As CDataset, ByRef objSheet As Object, ByRef CurrRow As Integer)
        Dim dsh As CDatasetHeaderTIM
        Dim fHasGPS As Boolean
        Dim astrColumnCaptions() As String
        Dim astrColumnValues()() As String
        Dim strUnit As String
        Dim i As Integer
        Dim NoAxes As Integer

        dsh = DirectCast(Dataset.DatasetHeader, CDatasetHeaderTIM)

        'retrieve the column captions and values
        fHasGPS = dsh.HasGPS
        astrColumnCaptions = CValuesHelpers.GetColumnCaptionStringsT1(dsh, fHasGPS)
        astrColumnValues = CValuesHelpers.GetColumnValueStringsT1(dsh, Dataset.SubDatasets, fHasGPS)
        strUnit = GetUnitString(dsh)

        ' Same unit rule as HST: caption 3 only, or captions 3 to 5 when a results display is
        ' selected.
        If dsh.TempGraphResultsDisplay = teTempGraphResultsDisplayHST.None Then
            NoAxes = 3
        Else
            NoAxes = 5
        End If

        'add the unit strings
        For i = 3 To NoAxes
            astrColumnCaptions(i) += strUnit
        Next

        OpenDatasetHelper01(astrColumnCaptions, astrColumnValues, objSheet, CurrRow, True, Dataset.CountSubDataset)
    End Sub
    Private Sub OpenDatasetC1(ByRef Dataset As CDataset, ByRef objSheet As Object, ByRef CurrRow As Integer)
        Dim dsh As CDatasetHeaderCON
        Dim fHasGPS As Boolean
        Dim fHasCumData As Boolean
        Dim astrColumnCaptions() As String
        Dim astrColumnValues()() As String

        dsh = DirectCast(Dataset.DatasetHeader, CDatasetHeaderCON)
        'retrieve the column captions and values
        fHasGPS = dsh.HasGPS
        ' Cumulative columns are requested only when the store range is Default. Captions and
        ' values must get the same flag so the columns line up.
        fHasCumData = dsh.StoreRange = teDataStoreRange.Default
        astrColumnCaptions = CValuesHelpers.GetColumnCaptionStringsC1(dsh, fHasCumData, fHasGPS)
        astrColumnValues = _
            CValuesHelpers.GetColumnValueStringsC1(dsh, Dataset.SubDatasets, fHasCumData, fHasGPS)

        'add unit strings
        astrColumnCaptions(2) += GetUnitString(dsh)

        OpenDatasetHelper01(astrColumnCaptions, astrColumnValues, objSheet, CurrRow, True, Dataset.CountSubDataset)
    End Sub
    Private Sub OpenDatasetLF3(ByRef Dataset As CDataset, ByRef objSheet As Object, ByRef CurrRow As Integer)
        Dim dsh As CDatasetHeaderLF3
        Dim fHasGPS As Boolean
        Dim astrColumnCaptions() As String
        Dim astrColumnValues()() As String
        Dim strUnit As String
        Dim i As Integer

        dsh = DirectCast(Dataset.DatasetHeader, CDatasetHeaderLF3)

        'retrieve the column captions and values
        fHasGPS = dsh.HasGPS
        astrColumnCaptions = CValuesHelpers.GetColumnCaptionStringsLF3(dsh, fHasGPS)
        astrColumnValues = CValuesHelpers.GetColumnValueStringsLF3(dsh, fHasGPS)
        strUnit = GetUnitString(dsh)
        'add the unit strings
        For i = 1 To 4
            astrColumnCaptions(i) += strUnit
        Next
        'add the frequency unit string
        astrColumnCaptions(5) += GetUnitStringForFreqEHP(dsh)
        OpenDatasetHelper01(astrColumnCaptions, astrColumnValues, objSheet, CurrRow, False, Dataset.CountSubDataset)
    End Sub
    Private Sub OpenDatasetLFM(ByRef Dataset As CDataset, ByRef objSheet As Object, ByRef CurrRow As Integer)
        Dim dsh As CDatasetHeaderLFM
        Dim fHasGPS As Boolean
        Dim astrColumnCaptions() As String
        Dim astrColumnValues()() As String
        Dim strUnit As String
        Dim i As Integer

        dsh = DirectCast(Dataset.DatasetHeader, CDatasetHeaderLFM)

        'retrieve the column captions and values
        fHasGPS = dsh.HasGPS
        astrColumnCaptions = CValuesHelpers.GetColumnCaptionStringsLFM(dsh, fHasGPS)
        astrColumnValues = CValuesHelpers.GetColumnValueStringsLFM(dsh, fHasGPS)
        strUnit = GetUnitString(dsh)
        'add the unit strings
        For i = 1 To 4
            astrColumnCaptions(i) += strUnit
        Next
        'add the frequency unit string
        astrColumnCaptions(5) += GetUnitStringForFreqEHP(dsh)
        OpenDatasetHelper01(astrColumnCaptions, astrColumnValues, objSheet, CurrRow, False, Dataset.CountSubDataset)
    End Sub

    Private Sub OpenDatasetLFS(ByRef Dataset As CDataset, ByRef objSheet As Object, ByRef CurrRow As Integer)
        Dim dsh As CDatasetHeaderLFS
        Dim fHasGPS As Boolean
        Dim astrColumnCaptions() As String
        Dim astrTableCaptions() As String
        Dim astrColumnValues()() As String

        Dim string01 As String
        Dim string02 As String

        dsh = DirectCast(Dataset.DatasetHeader, CDatasetHeaderLFS)

        'retrieve the column captions and values
        fHasGPS = dsh.HasGPS
        ' The table captions depend on the number of sub datasets and are written as the three
        ' label/value pair rows by OpenDatasetHelper02.
        astrTableCaptions = CValuesHelpers.GetTableCaptionStringsLFS(dsh, Dataset.SubDatasets.Count)
        astrColumnCaptions = CValuesHelpers.GetColumnCaptionStringsLFS(dsh, fHasGPS)
        astrColumnValues = CValuesHelpers.GetColumnValueStringsLFS(dsh, Dataset.SubDatasets, fHasGPS)
        'add the unit and frequency unit strings
        string01 = GetUnitString(dsh)
        astrColumnCaptions(2) += string01
        string02 = GetUnitStringForFreqEHP(dsh)
        astrColumnCaptions(1) += string02
        OpenDatasetHelper02(astrTableCaptions, astrColumnCaptions, _
            astrColumnValues, objSheet, CurrRow, False, Dataset.CountSubDataset)
    End Sub

    Private Sub OpenDatasetLFST(ByRef Dataset As CDataset, ByRef objSheet As Object, ByRef CurrRow As Integer)
        Dim dsh As CDatasetHeaderLFST
        Dim fHasGPS As Boolean
        Dim astrColumnCaptions() As String
        Dim astrTableCaptions() As String
        Dim astrColumnValues()() As String

        Dim string01 As String
        Dim string02 As String

        dsh = DirectCast(Dataset.DatasetHeader, CDatasetHeaderLFST)

        'retrieve the column captions and values
        fHasGPS = dsh.HasGPS
        astrTableCaptions = CValuesHelpers.GetTableCaptionStringsLFST(dsh, Dataset.SubDatasets.Count)
        astrColumnCaptions = CValuesHelpers.GetColumnCaptionStringsLFST(dsh, fHasGPS)
        astrColumnValues = CValuesHelpers.GetColumnValueStringsLFST(dsh, Dataset.SubDatasets, fHasGPS)
        'add the unit and frequency unit strings

        string01 = GetUnitString(dsh)
        astrColumnCaptions(2) += string01
        string02 = GetUnitStringForFreqEHP(dsh)
        astrColumnCaptions(1) += string02

        OpenDatasetHelper02(astrTableCaptions, astrColumnCaptions, _
            astrColumnValues, objSheet, CurrRow, False, Dataset.CountSubDataset)
    End Sub
    Private Sub OpenDatasetLFT(ByRef Dataset As CDataset, ByRef objSheet As Object, ByRef CurrRow As Integer)
        Dim dsh As CDatasetHeaderLFT
        Dim fHasGPS As Boolean
        Dim astrColumnCaptions() As String
        Dim astrColumnValues()() As String

        dsh = DirectCast(Dataset.DatasetHeader, CDatasetHeaderLFT)

        'retrieve the column captions and values
        fHasGPS = dsh.HasGPS
        astrColumnCaptions = CValuesHelpers.GetColumnCaptionStringsLFT(dsh, fHasGPS)
        astrColumnValues = CValuesHelpers.GetColumnValueStringsLFT(dsh, Dataset.SubDatasets, fHasGPS)
        'add the unit strings
        astrColumnCaptions(2) += GetUnitString(dsh)
        'add the frequency unit strings
        astrColumnCaptions(3) += GetUnitStringForFreqEHP(dsh)
        OpenDatasetHelper01(astrColumnCaptions, astrColumnValues, objSheet, CurrRow, True, Dataset.CountSubDataset)
    End Sub

    Private Sub OpenDatasetWPV(ByRef Dataset As CDataset, ByRef objSheet As Object, ByRef CurrRow As Integer)
        Dim dsh As CDatasetHeaderWPV
        Dim fHasGPS As Object
        Dim astrColumnCaptions() As String
        Dim astrColumnValues()() As String

        dsh = DirectCast(Dataset.DatasetHeader, CDatasetHeaderWPV)
        fHasGPS = dsh.HasGPS
        'retrieve the column captions and values
        astrColumnCaptions = CValuesHelpers.GetColumnCaptionStringsWPV(dsh, fHasGPS)
        astrColumnValues = CValuesHelpers.GetColumnValueStringsWPV(dsh, fHasGPS)
        'add the unit strings
        astrColumnCaptions(2) += GetUnitString(dsh)

        OpenDatasetHelper01(astrColumnCaptions, astrColumnValues, objSheet, CurrRow, True, Dataset.CountSubDataset)
    End Sub
    Private Sub OpenDatasetWPH(ByRef Dataset As CDataset, ByRef objSheet As Object, ByRef CurrRow As Integer, ByRef fSubGPSDataAvailable As Boolean)
        Dim dsh As CDatasetHeaderWPH
        Dim fHasGPS As Boolean
        Dim astrColumnCaptions() As String
        Dim astrColumnValues()() As String

        dsh = DirectCast(Dataset.DatasetHeader, CDatasetHeaderWPH)
        fHasGPS = dsh.HasGPS
        'retrieve the column captions and values
        astrColumnCaptions = CValuesHelpers.GetColumnCaptionStringsWPH(dsh, fHasGPS)
        astrColumnValues = CValuesHelpers.GetColumnValueStringsWPH(dsh, Dataset.SubDatasets, fHasGPS, fSubGPSDataAvailable)
        'add the unit strings
        astrColumnCaptions(2) += GetUnitString(dsh)

        OpenDatasetHelper01(astrColumnCaptions, astrColumnValues, objSheet, CurrRow, True, Dataset.CountSubDataset)
    End Sub
    Private Sub OpenDatasetDC3(ByRef Dataset As CDataset, ByRef objSheet As Object, ByRef CurrRow As Integer)
        Dim dsh As CDatasetHeaderDC3
        Dim fHasGPS As Boolean
        Dim astrTableCaptions() As String
        Dim astrColumnCaptions() As String
        Dim astrColumnValues()() As String

        dsh = DirectCast(Dataset.DatasetHeader, CDatasetHeaderDC3)

        fHasGPS = dsh.HasGPS
        'retrieve the column captions and values

        astrTableCaptions = CValuesHelpers.GetTableCaptionStringsDC3(dsh, Dataset.SubDatasets)
        astrColumnCaptions = CValuesHelpers.GetColumnCaptionStringsDC3(dsh, fHasGPS)
        astrColumnValues = CValuesHelpers.GetColumnValueStringsDC3(dsh, Dataset.SubDatasets, fHasGPS)

        OpenDatasetHelper03(astrTableCaptions, astrColumnCaptions, _
            astrColumnValues, objSheet, CurrRow, False, Dataset.CountSubDataset)
    End Sub


    Private Sub OpenDatasetDCT(ByRef Dataset As CDataset, ByRef objSheet As Object, ByRef CurrRow As Integer)
        Dim dsh As CDatasetHeaderDCT
        Dim fHasGPS As Boolean
        Dim astrColumnCaptions() As String
        Dim astrColumnValues()() As String
        Dim strUnit As String

        dsh = DirectCast(Dataset.DatasetHeader, CDatasetHeaderDCT)

        'retrieve the column captions and values
        fHasGPS = dsh.HasGPS
        astrColumnCaptions = CValuesHelpers.GetColumnCaptionStringsDCT(dsh, fHasGPS)
        astrColumnValues = CValuesHelpers.GetColumnValueStringsDCT(dsh, Dataset.SubDatasets, fHasGPS)
        strUnit = GetUnitString(dsh)
        'add the unit strings
        astrColumnCaptions(2) += strUnit
        ' DCT uses the right-aligned variant of the writer. Column index 1 is still converted to a
        ' date.
        OpenDatasetHelper01Var01(astrColumnCaptions, astrColumnValues, objSheet, CurrRow, True, Dataset.CountSubDataset)
    End Sub

End Class
