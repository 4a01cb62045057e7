#Region "Imports"
Imports Jalvanor.Datasets.NBM
#End Region

Public Class CExcel

    ''' <summary>
    ''' Sums the sub-dataset counts of all datasets as the progress total, then runs the export
    ''' inside the modal progress dialog.
    ''' </summary>
    Public Shared Sub OpenExcel(ByRef Datasets() As CDataset)
        m_Datasets = Datasets
        Dim iCountDatasets As Integer = 0
        For Each objDataset As CDataset In Datasets
            iCountDatasets += objDataset.CountSubDataset
        Next

        'Datasets exportieren
        ProgressBox = New ExportImportProgressBox
        ProgressBox.ShowModalExportSubs(AddressOf OpenExcelHelper, iCountDatasets)


        ' The shared fields only hold state for OpenExcelHelper, so they are cleared once the
        ' dialog returns.
        m_Datasets = Nothing
        ProgressBox = Nothing
    End Sub

    Friend Const strTimeFormat As String = "h:mm:ss"
    Friend Const strDateFormat As String = "m/d/yyyy"
    Private Shared objExcelApp As Object
    Private Shared objWorkBook As Object
    Private Shared objSheet As Object
    Friend Const xlRight As Int32 = -4152

    Private Shared m_Datasets() As CDataset
    Friend Shared ProgressBox As ExportImportProgressBox

    ''' <summary>
    ''' Reads the CurVer ProgID, e.g. "Excel.Application.16" gives 16, and accepts only 9 or higher.
    ''' A missing key, a missing value or an unparsable number falls through the empty Catch and
    ''' returns False.
    ''' </summary>
    Public Shared Function IsExcelAvailable() As Boolean
        Dim m_bExcelAvailable As Boolean = False
        Try
            Dim objVer As Object = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("Excel.Application"). _
            OpenSubKey("CurVer").GetValue(String.Empty)
            If Not (objVer Is Nothing) Then
                If Integer.Parse(CStr(objVer). _
                 Replace("Excel.Application.", String.Empty)) >= 9 Then
                    m_bExcelAvailable = True
                End If
            End If
        Catch
        End Try
        Return m_bExcelAvailable
    End Function

#Region "Hilfsfunktionen"

    Private Shared Sub OpenExcelHelper()
        Dim ObjThread As System.Threading.Thread = System.Threading.Thread.CurrentThread
        Dim CurrCulture As System.Globalization.CultureInfo = ObjThread.CurrentCulture
        Dim EngCulture As New Globalization.CultureInfo("en-US")
        ' Excel automation runs under en-US for the whole export. The original culture is restored
        ' further down.
        ObjThread.CurrentCulture = EngCulture

        Dim oConvFactory() As CExcelBase = {New CExcelGeneral, New CExcelValues(EngCulture.NumberFormat.NumberDecimalSeparator)}


        objExcelApp = CreateObject("Excel.Application")
        ' Remembers the user's setting so the new workbook starts with exactly one sheet. The
        ' setting is restored after the loop.
        Dim iCountSheets As Double = objExcelApp.SheetsInNewWorkbook
        objExcelApp.SheetsInNewWorkbook = 1
        objWorkBook = objExcelApp.Workbooks.Add
        objSheet = objWorkBook.Sheets(1)

        ' Sheets.Add inserts before the active sheet, so going from last to first leaves the
        ' sheets in dataset order. The first pass, which is the last dataset, reuses sheet 1.
        For iCurrDataset As Integer = m_Datasets.Length - 1 To 0 Step -1
            Dim iRow As Integer = 1
            Dim objTSDataset As CDataset = m_Datasets(iCurrDataset)
            'Workbook beim zweiten Datensatz einfügen
            If iCurrDataset < m_Datasets.Length - 1 Then
                objSheet = objWorkBook.Sheets.Add
            End If

            'Sheet Name setzen
            objSheet.Name = (objTSDataset.Index + 1).ToString("000")

            'Kopfdaten einsetzten
            For Each oTestFactory As CExcelBase In oConvFactory
                ' iRow is passed ByRef, so each converter writes below the block of the previous
                ' one.
                oTestFactory.OpenDataset(objTSDataset, objSheet, iRow)
            Next
        Next

        objExcelApp.SheetsInNewWorkbook = iCountSheets
        ObjThread.CurrentCulture = CurrCulture
        ' Visible and UserControl leave Excel open for the user after the references are released.
        objExcelApp.Visible = True
        objExcelApp.UserControl = True
        objSheet = Nothing
        objWorkBook = Nothing
        objExcelApp = Nothing
    End Sub
#End Region
End Class
