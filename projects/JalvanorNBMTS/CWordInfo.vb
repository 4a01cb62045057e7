Option Explicit On
Imports Jalvanor.Constants
Imports Jalvanor.Constants.NBM
Imports Jalvanor.Datasets.NBM

''' <summary>
''' Writes the dataset information section. Each table is appended at the end of the document, so
''' the call order in OpenDataset sets the order of the tables.
''' </summary>
Friend Class CWordInfo
    Inherits CWordBase


    Public Overrides ReadOnly Property ExportOrder() As Integer
        Get
            Return CApplicationSettings.PrintReportInfoOrder
        End Get
    End Property

    ''' <summary>
    ''' The section header is written only if at least one of the four print options is on. The
    ''' device table covers both the device info and the cal due date options.
    ''' </summary>
    Public Overrides Sub OpenDataset(ByRef Dataset As CDataset, ByRef objApp As Object, ByRef objDoc As Object)

        Dim oMissing As Object

        'Print the section only if at least one subsection is required
        If Not (Not CApplicationSettings.PrintReportDeviceInfo And Not CApplicationSettings.PrintReportCalDueDate And Not CApplicationSettings.PrintReportLocation And Not CApplicationSettings.PrintReportComment) Then

            'Add the first header
            oMissing = CDictionary.GetDictionaryEntry("TVInfoReportCaption")
            SectionHeader(objApp, objDoc, oMissing, True, False)

            'Add Subsection: Device model and serial numbers
            If CApplicationSettings.PrintReportDeviceInfo Or CApplicationSettings.PrintReportCalDueDate Then
                InfoDevice(Dataset, objApp, objDoc)
            End If

            'Add Subsection: Dataset location and GPS
            If CApplicationSettings.PrintReportLocation Then
                InfoLocation(Dataset, objApp, objDoc)
            End If

            'Add Subsection: Dataset comment
            If CApplicationSettings.PrintReportComment Then
                InfoComment(Dataset, objApp, objDoc)
            End If

        End If

    End Sub


    ''' <summary>
    ''' Row 1 holds the headers, followed by one row for each enabled option. With only the cal due
    ''' date enabled there are 2 rows, and the dates go into row 2.
    ''' </summary>
    Private Sub InfoDevice(ByRef Dataset As CDataset, ByRef objApp As Object, ByRef objDoc As Object)

        Dim ClsHeader As CDatasetHeader
        Dim strTemp As String
        Dim strSN As String
        Dim strDP As String
        Dim nTableCount As Integer
        Dim NumRows As Integer
        Dim lngWidth As Integer
        Dim objTable As Object
        Dim objRange As Object

        ClsHeader = Dataset.DatasetHeader

        'Cells/Rows with data...
        If CApplicationSettings.PrintReportDeviceInfo And CApplicationSettings.PrintReportCalDueDate Then NumRows = 3 Else NumRows = 2

        'Add table with number of rows
        nTableCount = objDoc.Paragraphs.Count
        ' The table replaces the document's last paragraph. The empty paragraph added at the end
        ' of each sub keeps the next table from landing in this one.
        objRange = objDoc.Paragraphs(nTableCount).Range
        objTable = objRange.Tables.Add(Range:=objRange, NumRows:=NumRows, NumColumns:=3)

        'Look for column width
        lngWidth = objTable.Columns(1).Width
        ' Right-aligned tab stop (Alignment 2) placed 1.5 cm inside the column width. Values after
        ' the tab line up near the cell's right edge. For example, 150 pt - 42.52 pt is stored as
        ' 107, because the width is an Integer.
        lngWidth -= objApp.CentimetersToPoints(1.5)


        'Set bold fonts and borders
        objTable.Select()
        ' Bold is applied through the selection, so the Word selection moves onto the table.
        objApp.Selection.Font.Bold = True
        With objTable
            .Borders.InsideLineStyle = 1 'wdLineStyle.wdLineStyleDot
            .Borders.InsideLineWidth = 4 'wdLineWidth.wdLineWidth075pt 
            .Borders.OutsideLineStyle = 1 'wdLineStyle.wdLineStyleDot
            .Borders.OutsideLineWidth = 4 'wdLineWidth.wdLineWidth075pt 
        End With

        ' From here NumRows is the current row index, not the row count.
        NumRows = 1

        'Insert headers: Device Header
        strTemp = CDictionary.GetDictionaryEntry("labelDSHeaderDevice")
        objTable.Cell(NumRows, 1).Range.InsertAfter(strTemp)
        'Insert headers: Probe header
        strTemp = CDictionary.GetDictionaryEntry("labelDSHeaderProbe")
        objTable.Cell(NumRows, 2).Range.InsertAfter(strTemp)
        'If user want to print frequency corrections then Print Cal Factors
        If CApplicationSettings.PrintReportDeviceInfo Then
            ' These conditions must match the value conditions further down. If neither holds,
            ' column 3 stays empty in every row.
            If ClsHeader.IsFrequencyCorrection Then
                'Insert headers: Cal freq header
                strTemp = CDictionary.GetDictionaryEntry("labelDSHeaderFreqCorr")
                objTable.Cell(NumRows, 3).Range.InsertAfter(strTemp)
            ElseIf ClsHeader.IsApplyStandard And (ClsHeader.DatasetType = teNBM.FieldStrength_Spectrum Or ClsHeader.DatasetType = teNBM.Spectrum_FieldStrength) Then
                'Insert headers: Standard header
                strTemp = CDictionary.GetDictionaryEntry("labelDSHeaderFreqStnd")
                objTable.Cell(NumRows, 3).Range.InsertAfter(strTemp)
            End If
        End If

        'Dataset info for product name and serial number
        If CApplicationSettings.PrintReportDeviceInfo Then
            ' The device row is always row 2. The cal due date row comes after it, or becomes row
            ' 2 when device info is off.
            NumRows += 1
            strTemp = CDictionary.GetDictionaryEntry("labelDSHeaderModel")
            strSN = CDictionary.GetDictionaryEntry("labelDSHeaderSN")
            'Insert info: Device product name and serial number
            strDP = strTemp & vbTab & ClsHeader.DeviceProductName & vbCrLf
            strDP &= strSN & vbTab & ClsHeader.DeviceSerialNumber
            objTable.Cell(NumRows, 1).Range.ParagraphFormat.TabStops.Add(Position:=lngWidth, Alignment:=2)
            objTable.Cell(NumRows, 1).Range.InsertAfter(strDP)
            'Insert info: Probe product name and serial number
            strDP = strTemp & vbTab & ClsHeader.ProbeProductName & vbCrLf
            strDP &= strSN & vbTab & ClsHeader.ProbeSerialNumber
            objTable.Cell(NumRows, 2).Range.ParagraphFormat.TabStops.Add(Position:=lngWidth, Alignment:=2)
            objTable.Cell(NumRows, 2).Range.InsertAfter(strDP)

            'Prepare frequency cell
            strTemp = CDictionary.GetDictionaryEntry("labelDSHeaderFreq")
            ' The tab stop is set even when no frequency text is written into the cell.
            objTable.Cell(NumRows, 3).Range.ParagraphFormat.TabStops.Add(Position:=lngWidth, Alignment:=2)
            strDP = strTemp & vbTab
            'If user want to print frequency corrections then Print Cal Factors
            If ClsHeader.IsFrequencyCorrection Then
                'Insert info: Cal Freq
                strDP &= CSharedObjects.FreqToVariableTriadString(ClsHeader.Frequency)
                objTable.Cell(NumRows, 3).Range.InsertAfter(strDP)
            ElseIf ClsHeader.IsApplyStandard And (ClsHeader.DatasetType = teNBM.FieldStrength_Spectrum Or ClsHeader.DatasetType = teNBM.Spectrum_FieldStrength) Then
                'If user want to print standards on dataset then print standard frequency
                strDP &= CSharedObjects.FreqToVariableTriadString(ClsHeader.Frequency)
                objTable.Cell(NumRows, 3).Range.InsertAfter(strDP)
            End If
        End If

        'Print Calibration Due Date if required
        If CApplicationSettings.PrintReportCalDueDate Then
            ' Column 3 of the cal due date row is left empty.
            NumRows += 1
            strTemp = CDictionary.GetDictionaryEntry("labelDSHeaderCalDueDate")
            'Insert info: Device cal due date
            strDP = strTemp & vbCrLf & ClsHeader.DeviceCalDueDate.ToString(CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo)
            objTable.Cell(NumRows, 1).Range.InsertAfter(strDP)
            'Insert info: Probe cal due date
            strDP = strTemp & vbCrLf & ClsHeader.ProbeCalDueDate.ToString(CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo)
            objTable.Cell(NumRows, 2).Range.InsertAfter(strDP)
        End If

        'Terminate table object
        objTable = Nothing

        nTableCount = objDoc.Paragraphs.Count
        objDoc.Paragraphs(nTableCount).Range.InsertParagraphAfter()

    End Sub

    Private Sub InfoLocation(ByRef Dataset As CDataset, ByRef objApp As Object, ByRef objDoc As Object)

        Dim ClsHeader As CDatasetHeader
        Dim strTemp As String
        Dim HasGPS As Object
        Dim nTableCount As Integer
        Dim lngWidth As Integer
        Dim objTable As Object
        Dim objRange As Object


        ClsHeader = Dataset.DatasetHeader
        ' When there is no GPS fix, both the altitude and the latitude/longitude cell are skipped.
        ' The location label is still written.
        HasGPS = ClsHeader.HasGPS

        'Add table with number of rows
        nTableCount = objDoc.Paragraphs.Count
        objRange = objDoc.Paragraphs(nTableCount).Range
        objTable = objRange.Tables.Add(Range:=objRange, NumRows:=2, NumColumns:=2)

        'Look for column width
        lngWidth = objTable.Columns(1).Width
        ' Uses a wider 2.7 cm margin so the tab stop clears the location and GPS labels.
        lngWidth -= objApp.CentimetersToPoints(2.7)

        'Set bold fonts and borders
        objTable.Select()
        objApp.Selection.Font.Bold = True
        With objTable
            .Borders.InsideLineStyle = 1 'wdLineStyle.wdLineStyleDot
            .Borders.InsideLineWidth = 4 'wdLineWidth.wdLineWidth075pt 
            .Borders.OutsideLineStyle = 1 'wdLineStyle.wdLineStyleDot
            .Borders.OutsideLineWidth = 4 'wdLineWidth.wdLineWidth075pt 
        End With

        'Insert Location label 
        strTemp = CDictionary.GetDictionaryEntry("labelDSInfoLocation")
        objTable.Cell(1, 1).Range.InsertAfter(strTemp)

        'Insert dataset header location 
        strTemp = CDictionary.GetDictionaryEntry("labelDSHeaderLocation")
        If CBool(HasGPS And ClsHeader.HasValidGPSAltitude) Then
            strTemp &= vbTab & CSharedObjects.GPSAltitudeToString(ClsHeader.GPSAltitude, CApplicationSettings.GPSAltitudeUnit)
            strTemp &= CDictionary.GetDictionaryEntry("labelDSHeaderAltitude")
        End If
        objTable.Cell(1, 2).Range.ParagraphFormat.TabStops.Add(Position:=lngWidth, Alignment:=2)
        objTable.Cell(1, 2).Range.InsertAfter(strTemp)

        'Insert dataset location address 
        If Dataset.Address <> String.Empty Then
            objTable.Cell(2, 1).Range.InsertAfter(Dataset.Address)
            'Check for multi-line text, pad single lines with a line break
            objTable.Cell(2, 1).Range.Select()
            objApp.Selection.End -= 1
            If objApp.Selection.Range.ComputeStatistics(1) < 2 Then 'wdStatisticLines
                objTable.Cell(2, 1).Range.InsertAfter(vbCrLf)
            End If
        Else
            ' An empty address still gets a line break, so the row keeps the same minimum height.
            objTable.Cell(2, 1).Range.InsertAfter(vbCrLf)
        End If

        'Insert GPS with latitude and longitude, if any
        If CBool(HasGPS) Then
            'Insert GPS label 
            strTemp = CDictionary.GetDictionaryEntry("labelDSHeaderLatitude")
            strTemp &= vbTab & CSharedObjects.LatitudeValueToString(ClsHeader.GPSLatitude, CApplicationSettings.GPSFormat) & vbCrLf
            strTemp &= CDictionary.GetDictionaryEntry("labelDSHeaderLongitude")
            strTemp &= vbTab & CSharedObjects.LongitudeValueToString(ClsHeader.GPSLongitude, CApplicationSettings.GPSFormat)
            objTable.Cell(2, 2).Range.ParagraphFormat.TabStops.Add(Position:=lngWidth, Alignment:=2)
            objTable.Cell(2, 2).Range.InsertAfter(strTemp)
        End If

        'Terminate table object
        objTable = Nothing

        nTableCount = objDoc.Paragraphs.Count
        objDoc.Paragraphs(nTableCount).Range.InsertParagraphAfter()

    End Sub

    ''' <summary>
    ''' A one-column table with a label row and a text row. The text row is padded to at least two
    ''' lines, the same way as the address cell.
    ''' </summary>
    Private Sub InfoComment(ByRef Dataset As CDataset, ByRef objApp As Object, ByRef objDoc As Object)

        Dim strTemp As String
        Dim nTableCount As Integer
        Dim objTable As Object
        Dim objRange As Object

        'Add table with number of rows
        nTableCount = objDoc.Paragraphs.Count
        objRange = objDoc.Paragraphs(nTableCount).Range
        objTable = objRange.Tables.Add(Range:=objRange, NumRows:=2, NumColumns:=1)

        'Set bold fonts and borders
        objTable.Select()
        objApp.Selection.Font.Bold = True
        With objTable
            .Borders.InsideLineStyle = 1 'wdLineStyle.wdLineStyleDot
            .Borders.InsideLineWidth = 4 'wdLineWidth.wdLineWidth075pt 
            .Borders.OutsideLineStyle = 1 'wdLineStyle.wdLineStyleDot
            .Borders.OutsideLineWidth = 4 'wdLineWidth.wdLineWidth075pt 
        End With

        'Insert Comment label 
        strTemp = CDictionary.GetDictionaryEntry("labelDSInfoComment")
        objTable.Cell(1, 1).Range.InsertAfter(strTemp)

        'Insert Comment Text 
        If Dataset.TextComment <> String.Empty Then
            objTable.Cell(2, 1).Range.InsertAfter(Dataset.TextComment)
            'Check for multi-line text, pad single lines with a line break
            objTable.Cell(2, 1).Range.Select()
            objApp.Selection.End -= 1
            If objApp.Selection.Range.ComputeStatistics(1) < 2 Then 'wdStatisticLines
                objTable.Cell(2, 1).Range.InsertAfter(vbCrLf)
            End If
        Else
            objTable.Cell(2, 1).Range.InsertAfter(vbCrLf)
        End If

        'Terminate table object
        objTable = Nothing

        nTableCount = objDoc.Paragraphs.Count
        objDoc.Paragraphs(nTableCount).Range.InsertParagraphAfter()

    End Sub

End Class
