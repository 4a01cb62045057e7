Friend Class CExcelGeneral : Inherits CExcelBase

    ''' <summary>
    ''' Writes the parameter name/value rows from CurrRow, then location, comment and an
    ''' optional caption row, and moves CurrRow past them.
    ''' </summary>
    Public Overrides Sub OpenDataset(ByRef Dataset As Jalvanor.Datasets.NBM.CDataset, ByRef objSheet As Object, ByRef CurrRow As Integer)
        Jalvanor.NBM_TS.CGeneralHelpers.FillArrayParamNames(Dataset)
        Dim iRelRow As Integer
        Dim sAddress As String
        Dim sCountSubDataset As String() = Jalvanor.NBM_TS.CGeneralHelpers.FillArrayParamValues(Dataset)
        Dim iCountParam As Integer = Jalvanor.NBM_TS.CGeneralHelpers.astrParamNames.Length
        Dim strHTMLi
        Dim iCountSubDatasets As Integer
        Dim iCount As Integer

        For iCount = 0 To iCountParam - 1
            objSheet.Cells(iCount + CurrRow, 1).Value = Jalvanor.NBM_TS.CGeneralHelpers.astrParamNames(iCount)
            ' The leading apostrophe makes Excel store the value as text, so values are not
            ' reinterpreted as numbers or dates.
            objSheet.Cells(iCount + CurrRow, 2).Value = "'" & sCountSubDataset(iCount)
        Next

        ' Carriage returns in address and comment become spaces, so each stays on one line.
        strHTMLi = vbCr
        ' DataSet Information
        objSheet.Cells(iCountParam + CurrRow, 1).Value = Jalvanor.NBM_TS.CDictionary.GetDictionaryEntry("labelDSInfoLocation")
        sAddress = Dataset.Address.Replace(strHTMLi, " ")
        objSheet.Cells(iCountParam + CurrRow, 2).Value = sAddress
        objSheet.Cells(iCountParam + CurrRow + 1, 1).Value = Jalvanor.NBM_TS.CDictionary.GetDictionaryEntry("labelDSInfoComment")
        sAddress = Dataset.TextComment.Replace(strHTMLi, " ")
        objSheet.Cells(iCountParam + CurrRow + 1, 2).Value = sAddress

        iCountSubDatasets = Dataset.CountSubDataset
        ' For TG and TT datasets the count row always shows 1.
        If Dataset.DatasetHeader.DatasetType = Jalvanor.Constants.NBM.teNBM.RcvTempGraph_TG Then iCountSubDatasets = 1

        If Dataset.DatasetHeader.DatasetType = Jalvanor.Constants.NBM.teNBM.RcvTempTable_TT Then iCountSubDatasets = 1
        ' These are the rows after the parameters: location and comment make 2, and the
        ' LFT/DCT caption makes 3. With 20 parameters and CurrRow 1, the next CurrRow is 23 or
        ' 24.
        iRelRow = 2
        If Dataset.DatasetHeader.DatasetType = Jalvanor.Constants.NBM.teNBM.XbarLFTTable_LFT AndAlso _
         Dataset.DatasetHeader.TempGraphResultsDisplay = Jalvanor.Constants.NBM.teNBM.StringFinalMedianVal Then
            ' tabellarische Darstellung Mittelwerte pro MB für LFT 
            objSheet.Cells(iCountParam + 2 + CurrRow, 1).Value = Jalvanor.NBM_TS.CDictionary.GetDictionaryEntry("label2DSValuesLFT")
            sAddress = Jalvanor.NBM_TS.CValuesHelpers.GetTableCaptionLFT_StringMedianVal(CType(Dataset.DatasetHeader, Jalvanor.Datasets.NBM.CDatasetHeaderLFT))
            objSheet.Cells(iCountParam + 2 + CurrRow, 2).Value = sAddress
            iRelRow = 3
        End If

        ' tabellarische Darstellung Mittelwerte pro MB für DCT
        If Dataset.DatasetHeader.DatasetType = Jalvanor.Constants.NBM.teNBM.XbarDCTTable_DCT AndAlso _
         Dataset.DatasetHeader.TempGraphResultsDisplay = Jalvanor.Constants.NBM.teNBM.StringFinalMedianVal Then
            objSheet.Cells(iCountParam + 2 + CurrRow, 1).Value = Jalvanor.NBM_TS.CDictionary.GetDictionaryEntry("label2DSValuesLFT")
            sAddress = Jalvanor.NBM_TS.CValuesHelpers.GetTableCaptionDCT_StringMedianVal(CType(Dataset.DatasetHeader, Jalvanor.Datasets.NBM.CDatasetHeaderDCT))
            objSheet.Cells(iCountParam + 2 + CurrRow, 2).Value = sAddress
            iRelRow = 3
        End If


        'Anzahl Datensätze
        With objSheet
            ' These fixed offsets overwrite value cells and rely on the row order from
            ' FillArrayParamNames.
            .Cells(CurrRow + 1, 2).Value = iCountSubDatasets ' iCountSubDatasets statt iCountDatasets zuweisen

            'Erstellungsdatum
            .Cells(CurrRow + 2, 2).Value = Dataset.DatasetHeader.StoringDateTime.ToOADate
            .Cells(CurrRow + 3, 2).Value = Dataset.DatasetHeader.StoringDateTime.ToOADate

            .Cells(CurrRow + 2, 2).NumberFormat = Jalvanor.NBM_TS.CExcel.strDateFormat
            .Cells(CurrRow + 3, 2).NumberFormat = Jalvanor.NBM_TS.CExcel.strTimeFormat

            .Cells(CurrRow + 10, 2).Value = Dataset.DatasetHeader.DeviceCalDueDate.ToOADate
            .Cells(CurrRow + 13, 2).Value = Dataset.DatasetHeader.ProbeCalDueDate.ToOADate

            .Cells(CurrRow + 10, 2).NumberFormat = Jalvanor.NBM_TS.CExcel.strDateFormat
            .Cells(CurrRow + 13, 2).NumberFormat = Jalvanor.NBM_TS.CExcel.strDateFormat

            If Dataset.DatasetHeader.DatasetType = Jalvanor.Constants.NBM.teNBM.CON Then
                Dim oDatasetHdrCON As Jalvanor.Datasets.NBM.CDatasetHeaderCON = _
                CType(Dataset.DatasetHeader, Jalvanor.Datasets.NBM.CDatasetHeaderCON)
                ' The cast is reached only for Surv_CON headers.
                .Cells(CurrRow + 42, 2).Value = oDatasetHdrCON.StopTime.ToOADate
                .Cells(CurrRow + 42, 2).NumberFormat = Jalvanor.NBM_TS.CExcel.strTimeFormat
            End If
        End With

        objSheet.Columns(1).AutoFit()
        objSheet.Columns(2).AutoFit()

        'Aktuelle Zeile weiterzählen
        CurrRow = CurrRow + iCountParam + iRelRow
    End Sub

End Class
