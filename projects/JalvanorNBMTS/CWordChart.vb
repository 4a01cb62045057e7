Option Explicit On

Imports System.Drawing

Imports TorraDor.TranslationDictionary

Imports Jalvanor.NBM_API.NBMEnums

Imports NarDal.CLogbookGeneralFunctions
Imports Jalvanor.NBM_TS.NBM_Tree
Imports Jalvanor.Constants
Imports Jalvanor.Constants.NBM

''' <summary>
''' Adds a captioned chart image to the report, but only for the dataset types listed below. Its
''' position among the report sections comes from ExportOrder.
''' </summary>
Friend Class CWordChart
    Inherits CWordBase

    '=====================================================
    '   Reihenfolge im Dokument
    '-----------------------------------------------------
    Public Overrides ReadOnly Property ExportOrder() As Integer
        Get
            ' Position of the chart section in the document, taken from the application
            ' settings.
            ExportOrder = CApplicationSettings.PrintReportGraphicOrder
        End Get
    End Property

    '=====================================================
    '   Erstellt aus der Dataset die Liste für den
    '   gewünschten Report.
    '-----------------------------------------------------
    Public Overrides Sub OpenDataset(ByRef Dataset As Jalvanor.Datasets.NBM.CDataset, ByRef objApp As Object, ByRef objDoc As Object)
        Dim strHelp As String
        Dim nParagraphCount As Integer
        Dim bDocGenerated As Boolean

        '-----------------------------------------------------
        '   Soll keine Grafik exportiert werden?
        '-----------------------------------------------------
        If (CApplicationSettings.PrintReportGraphic = False) Then
            ' The setting switches the chart section off, so no caption and no image are
            ' added.
            Exit Sub
        End If

        '-----------------------------------------------------
        '   Manche Datensätze haben keine Grafik
        '-----------------------------------------------------

        '-----------------------------------------------------
        '   Nur für die folgenden Datensatztypen wird eine Grafik erstellt
        '-----------------------------------------------------
        If Not ((Dataset.DatasetHeader.DatasetType <> teNBM.HST) And
            (Dataset.DatasetHeader.DatasetType <> teNBM.TIM) And
            (Dataset.DatasetHeader.DatasetType <> teNBM.CON) And
            (Dataset.DatasetHeader.DatasetType <> teNBM.LFT) And
            (Dataset.DatasetHeader.DatasetType <> teNBM.LFS) And
            (Dataset.DatasetHeader.DatasetType <> teNBM.LFP) And
            (Dataset.DatasetHeader.DatasetType <> teNBM.WPH) And
            (Dataset.DatasetHeader.DatasetType <> teNBM.DCT)) Then

            '-----------------------------------------------------
            '   Grafik als Bitmap exportieren
            '-----------------------------------------------------
            Using objChartMap As Bitmap = CChartToBitmap.ExportDataset(Dataset)

            '-----------------------------------------------------
            '   Grafik mit Header in das Dokument einfügen
            '-----------------------------------------------------
            strHelp = CDictionary.GetDictionaryEntry("TVChartReportCaption")
            ' The caption is written before the image is saved. If saving fails, the caption
            ' stays in the document without a picture.
            SectionHeader(objApp, objDoc, strHelp, True)

            '----------------------------------
            ' get the paragraph count like a cursor
            '-----------------------------------------------------
            nParagraphCount = objDoc.Paragraphs.Count

            '-----------------------------------------------------
            '   Tabellenbild sichern
            '-----------------------------------------------------
            bDocGenerated = False   'Verhindert weitere Ausgabe, falls das Speichern schiefgeht
            ' A failed save is swallowed. The picture is then not inserted, and the report
            ' goes on without an error.
            Try
                ' Every chart is written to the same temporary file, which replaces the
                ' previous image. Bitmap format keeps the chart unscaled and uncompressed.
                objChartMap.Save(CWord.m_strTempPicturePath, Imaging.ImageFormat.Bmp)
                bDocGenerated = True
            Catch
                'Nichts zu tun, da bDocGenerated bereits richtig initialisiert ist.
            End Try

            'Tabellenbild einfügen
            If bDocGenerated = True Then
                ' The paragraph count was read after the caption, so this is the last
                ' paragraph, directly below the caption.
                With objDoc.Paragraphs(nParagraphCount).Range()
                    .InlineShapes.AddPicture(FileName:=CWord.m_strTempPicturePath)
                    ' Opens a new paragraph after the image so the next section does not share
                    ' its line.
                    .InsertParagraphAfter()
                End With
            End If
            End Using
        End If
    End Sub
End Class
