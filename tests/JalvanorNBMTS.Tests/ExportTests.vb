' Drives the Excel export and the Word report end to end and checks the text files they leave in a
' per-test temporary directory. The constructor prepares the shared dictionary, chart font and
' pens, and points OFFICE_STANDINS_DIR at a fresh directory. Dispose removes that directory.
' Helper functions build an XYZ dataset and an HST dataset with two history rows, share header
' fields through SetCommonHeader and finish both in Prepared. The directory variable and the
' report order settings are process-wide, so test parallelization is switched off for the
' assembly.
Imports System.Drawing
Imports System.IO
Imports Jalvanor.Constants.NBM
Imports Jalvanor.Datasets.NBM
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Excel export and Word report of datasets as the datalogger and database run them: CExcel and
''' CWord write into the Word/Excel stand-ins, which save what they got when they are made visible.
''' </summary>
Public Class ExportTests
    Implements IDisposable

    Private ReadOnly m_strOutputDir As String

    Public Sub New()
        ' xUnit builds a new instance for each test, so the Is Nothing guards keep the shared
        ' dictionaries from being rebuilt every time.
        If CDictionary.DefaultDictionary Is Nothing Then CDictionary.CreateDefaultDictionary()
        If CDictionary.VariableDictionary Is Nothing Then CDictionary.VariableDictionary = New Dictionary(Of String, String)
        ' the chart view sets the chart font and pens when the program shows a dataset
        If CChartHelpers.FontAxis Is Nothing Then CChartHelpers.FontAxis = SystemFonts.DefaultFont
        CChartHelpers.InitPens()
        ' A GUID in N format gives each test its own directory, which is why each test can expect
        ' exactly one output file through Single.
        m_strOutputDir = Path.Combine(Path.GetTempPath(), "nbm-office-" & Guid.NewGuid().ToString("N"))
        Environment.SetEnvironmentVariable("OFFICE_STANDINS_DIR", m_strOutputDir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The check covers a test that ends before anything was written, and Delete with True
        ' removes the files as well.
        If Directory.Exists(m_strOutputDir) Then Directory.Delete(m_strOutputDir, True)
    End Sub

    <Fact>
    Public Sub ExcelExportWritesEachDatasetsGeneralPartAndValuesOnItsSheet()
        Dim Datasets() As CDataset = {NewXyzDataset(0), NewHstDataset(1)}

        CExcel.OpenExcel(Datasets)

        Dim strText As String = File.ReadAllText(Directory.GetFiles(m_strOutputDir, "Excel-*.txt").Single())
        ' Splitting on the sheet marker leaves the text before the first marker as element 0, so
        ' two datasets give three elements.
        Dim astrSheets() As String = strText.Split({"=== sheet "}, StringSplitOptions.None)
        Assert.Equal(3, astrSheets.Length)
        Assert.StartsWith("001 ===", astrSheets(1))
        Assert.StartsWith("002 ===", astrSheets(2))
        ' general part: location; values part: the XYZ axes, the history rows with their time
        Assert.Contains(CDictionary.GetDictionaryEntry("labelDSInfoLocation") & vbTab & "Tower 7", astrSheets(1))
        Assert.Contains(vbTab & "0.55" & vbTab & "0.62" & vbTab & "0.56" & vbTab, astrSheets(1))
        ' Columns run max, avg, min: the second history row (i = 1) has 3.5, 2.5, 1.5 and the
        ' first has 2.5, 1.5, 0.5. The time pattern leaves minutes and seconds open, so the exact
        ' row times are not pinned.
        Assert.Matches("\n2\t2025-03-12 10:0\d:\d\d\t\t3.5\t2.5\t1.5\n", astrSheets(2))
        Assert.Matches("\n1\t2025-03-12 10:0\d:\d\d\t\t2.5\t1.5\t0.5\n", astrSheets(2))
    End Sub

    <Fact>
    Public Sub WordReportWritesThePartsInTheOrderOfTheSettings()
        Dim Dataset As CDataset = NewHstDataset(0)
        Dataset.SetImage(0, New Bitmap(40, 30))
        CApplicationSettings.PrintReportPicturesOrder = 1
        CApplicationSettings.PrintReportTableValuesOrder = 2
        CApplicationSettings.PrintReportMeasParamsOrder = 3
        CApplicationSettings.PrintReportGraphicOrder = 4
        CApplicationSettings.PrintReportInfoOrder = 5
        Try
            CWord.OpenWord({Dataset}, New Bitmap(200, 80))
        Finally
            ' The settings are shared static state, so Finally restores the order info, values,
            ' chart, pictures, measurement parameters even if OpenWord throws.
            CApplicationSettings.PrintReportInfoOrder = 1
            CApplicationSettings.PrintReportTableValuesOrder = 2
            CApplicationSettings.PrintReportGraphicOrder = 3
            CApplicationSettings.PrintReportPicturesOrder = 4
            CApplicationSettings.PrintReportMeasParamsOrder = 5
        End Try

        Dim strText As String = File.ReadAllText(Directory.GetFiles(m_strOutputDir, "Word-*.txt").Single())
        Dim anPos() As Integer = {"TVPicturesReportCaption", "TVValuesReportCaption", "TVGeneralReportCaption", "TVChartReportCaption", "TVInfoReportCaption"}.
            Select(Function(k) strText.IndexOf(CDictionary.GetDictionaryEntry(k))).ToArray()
        ' IndexOf gives -1 for a missing caption, so this proves all five exist before the
        ' ascending-order comparison can mean anything.
        Assert.DoesNotContain(-1, anPos)
        Assert.Equal(anPos.OrderBy(Function(n) n), anPos)
        ' the picture, the history rows, the chart and the location in the info table
        Assert.Contains("[picture 40 x 30 px", strText)
        Dim Header As CDatasetHeader = Dataset.DatasetHeader
        ' Expected values go through the same formatter, unit and format as the report, so the
        ' check doesn't depend on those settings.
        Dim Value = Function(d As Double) CSharedObjects.TriadValueGraphToString(d, Header.TempUnit, Header.TempResultsFormat)
        Assert.Contains("2" & vbTab & Header.StoringDateTime.ToString(CApplicationSettings.DateAndTimeFormat, CSharedObjects.DateTimeFormatInfo) &
                        vbTab & vbTab & Value(3.5) & vbTab & Value(2.5) & vbTab & Value(1.5), strText)
        ' Both sides need three or more digits, which the 40 x 30 picture can't satisfy, so this
        ' finds a second, larger picture.
        Assert.Matches("\[picture \d{3,} x \d{3,} px", strText)
        Assert.Contains("| Tower 7", strText)
    End Sub

    Private Shared Function NewXyzDataset(ByVal Index As Integer) As CDataset
        Dim Header As New CDatasetHeaderXYZ()
        Header.DatasetFineType = teNBM.XYZ
        SetCommonHeader(Header, New DateTime(2025, 3, 12, 9, 41, 7))
        Header.RssRT = 0.9F
        Header.XAct = 0.55F
        Header.YAct = 0.62F
        Header.ZAct = 0.56F
        Header.RssAct = 1.0F
        Return Prepared(New CDataset(Index, Header, New List(Of CSubDataset)))
    End Function

    Private Shared Function NewHstDataset(ByVal Index As Integer) As CDataset
        Dim Header As New CDatasetHeaderHST()
        Header.DatasetFineType = teNBM.HST
        SetCommonHeader(Header, New DateTime(2025, 3, 12, 10, 2, 30))
        Header.SampleRate = 8
        Header.HistoryTimeScale = 6
        Dim Subs As New List(Of CSubDataset)
        For i As Integer = 0 To 1
            Dim Sub1 As New CSubDatasetHST()
            ' i = 0 gives min, avg and max of 0.5, 1.5 and 2.5, and i = 1 gives 1.5, 2.5 and 3.5,
            ' which are the rows both tests assert.
            Sub1.RssMin = 0.5F + i
            Sub1.RssAvg = 1.5F + i
            Sub1.RssMax = 2.5F + i
            Sub1.ZeroingFlag = teNBM.OFF
            Subs.Add(Sub1)
        Next
        Return Prepared(New CDataset(Index, Header, Subs))
    End Function

    Private Shared Sub SetCommonHeader(ByVal Header As CDatasetHeader, ByVal Stored As DateTime)
        Header.DeviceProductName = "NBM-550"
        Header.DeviceSerialNumber = "A-0042"
        Header.ProbeProductName = "EF 0391"
        Header.ProbeSerialNumber = "P-77"
        Header.ProbeEminA = 0.2F
        Header.ProbeEmaxA = 200.0F
        Header.StoringDateTime = Stored
        Header.StandardName = "Safety A"
        Header.AutoZeroInterval = "OFF"
        Header.Unit = teNBM.W_m2
        Header.FirstDisplayUnit = teNBM.W_m2
    End Sub

    ''' <summary>as the datalogger prepares a dataset it downloads</summary>
    Private Shared Function Prepared(ByVal Dataset As CDataset) As CDataset
        ' Both tests look for this address as the location, in the sheet's general part and in the
        ' Word info table.
        Dataset.Address = "Tower 7"
        Dataset.TextComment = "roof"
        CValuesChartHelpers.AssignDatasetZoom100Percent(Dataset)
        CValuesChartHelpers.ResetTempValues(Dataset.DatasetHeader)
        Return Dataset
    End Function

End Class
