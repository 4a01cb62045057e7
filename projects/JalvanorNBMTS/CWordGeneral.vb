Option Explicit On
Imports NarDal.CLogbookGeneralFunctions
Imports TorraDor.TranslationDictionary
Imports Jalvanor.NBM_API.NBMEnums
Imports NarDal.clsNBM_Logbook_Queries
Imports Jalvanor.NBM_TS.NBM_Tree
Imports Jalvanor.Constants

''' <summary>
''' Adds a captioned list of measurement parameter names and values, aligned with tab stops.
''' </summary>
Friend Class CWordGeneral
    Inherits CWordBase

    '=====================================================
    '   Reihenfolge im Dokument
    '-----------------------------------------------------
    Public Overrides ReadOnly Property ExportOrder() As Integer
        Get
            ' Position of the parameter list among the report sections, taken from the
            ' application settings.
            ExportOrder = CApplicationSettings.PrintReportMeasParamsOrder
        End Get
    End Property

    '=====================================================
    '   Erstellt aus der Datenset die Liste
    '   für den gewünschten Report. 
    '-----------------------------------------------------
    Public Overrides Sub OpenDataset(ByRef Dataset As Jalvanor.Datasets.NBM.CDataset, ByRef objApp As Object, ByRef objDoc As Object)
        Dim astrValues() As String
        Dim strHelp As String
        Dim strNewRange As String
        Dim iI As Integer
        Dim objRange As Object

        '-----------------------------------------------------
        '   Soll kein GeneralReport exportiert werden?
        '-----------------------------------------------------
        If (CApplicationSettings.PrintReportMeasParams = False) Then
            ' The setting switches the parameter list off, so nothing is added.
            Exit Sub
        End If

        '-----------------------------------------------------
        '   Meßparameter für den ausgewählten Datensatz laden
        '-----------------------------------------------------
        'Parameternamen
        CGeneralHelpers.FillArrayParamNames(Dataset)
        'Parameterwerte
        astrValues = CGeneralHelpers.FillArrayParamValues(Dataset)

        '-----------------------------------------------------
        '   Tabellen Header einfügen
        '-----------------------------------------------------
        strHelp = CDictionary.GetDictionaryEntry("TVGeneralReportCaption")
        ' After the caption, the last paragraph of the document is the anchor for the list.
        SectionHeader(objApp, objDoc, strHelp, True)

        '----------------------------------
        ' get the paragraph count like a cursor
        '-----------------------------------------------------
        iI = objDoc.Paragraphs.Count

        'Tabstopps für Parameternamen und Werte setzen
        'in Word use as tab character "^t" or vbTab (constant in Visual Basic)
        objRange = objDoc.Paragraphs(iI).Range

        With objRange.ParagraphFormat
            ' Left tab stops (alignment 0) at 1.5 cm (about 42.5 pt) for the name and at 7.5
            ' cm (about 212.6 pt) for the value.
            .TabStops.Add(Position:=objApp.CentimetersToPoints(1.5), Alignment:=0)
            .TabStops.Add(Position:=objApp.CentimetersToPoints(7.5), Alignment:=0)
        End With


        '-----------------------------------------------------
        '   Parameternamen und Werte eintragen
        '-----------------------------------------------------
        For iI = 0 To CGeneralHelpers.astrParamNames.Length - 1
            ' The leading tab moves the name to the first stop, and the second tab moves the
            ' value to the next stop.
            strNewRange = vbTab & CGeneralHelpers.astrParamNames(iI)
            ' The values are read by the index of the names. The value array must be at least
            ' as long as the name array.
            strNewRange = strNewRange & vbTab & astrValues(iI) & vbCr & vbLf
            objRange.InsertAfter(strNewRange)
        Next
    End Sub
End Class
