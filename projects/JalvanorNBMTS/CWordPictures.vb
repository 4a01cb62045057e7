Option Strict Off
Option Explicit On

Imports Jalvanor.Datasets.NBM
Imports System.Drawing
Imports System.Windows.Forms
Imports Jalvanor.GUIShared
Imports Jalvanor.GUIShared.NBM

Friend Class CWordPictures
    Inherits CWordBase

#Region "Public Methods"

    Public Overrides ReadOnly Property ExportOrder() As Integer
        Get
            Return CApplicationSettings.PrintReportPicturesOrder
        End Get
    End Property

    Public Overrides Sub OpenDataset(ByRef Dataset As CDataset, ByRef objApp As Object, ByRef objDoc As Object)

        'POPULACIJA SLIKAMA------------------------------------------------------------------------------------
        'Pictures
        If CApplicationSettings.PrintReportPictures = True Then
            Dim index As Integer 'indeks slike od 0 do 3
            Dim numParagraphs As Integer
            Dim objImage As Image
            Dim bFirstPicture As Boolean = True
            Dim bPictureSaveOK As Boolean = False

            ' Slots 0 to 3 are read in order; a slot with no image is skipped and leaves no gap in
            ' the document.
            For index = 0 To 3
                objImage = Dataset.GetImage(index)
                If objImage IsNot Nothing Then
                    ' The caption header is written once, just before the first picture found, so
                    ' a measurement with no pictures gets no section.
                    If bFirstPicture Then
                        Dim x As Object = CDictionary.GetDictionaryEntry("TVPicturesReportCaption")
                        SectionHeader(objApp, objDoc, x, True, False)
                        bFirstPicture = False
                    End If
                    bPictureSaveOK = False
                    Try
                        ' Every picture reuses the same temp path, which works because each file
                        ' is inserted before the next save overwrites it.
                        Call objImage.Save(CWord.m_strTempPicturePath, System.Drawing.Imaging.ImageFormat.Bmp)
                        bPictureSaveOK = True
                    Catch
                    End Try
                    If bPictureSaveOK Then
                        ' The picture goes into the document's last paragraph, so pictures follow
                        ' slot order.
                        numParagraphs = objDoc.Paragraphs.Count
                        With objDoc.Paragraphs(numParagraphs).Range
                            Call .InlineShapes.AddPicture(FileName:=CWord.m_strTempPicturePath)
                            'Prelazimo dva paragrafa da bi vise slika stajalo jedna ispod druge
                            Call .InsertParagraphAfter()
                            Call .InsertParagraphAfter()
                        End With
                    End If
                End If
            Next index
        End If

    End Sub

#End Region 'Public Methods

End Class
