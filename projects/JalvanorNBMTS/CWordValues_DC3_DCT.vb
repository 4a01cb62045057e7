Option Strict Off
Option Explicit On

Imports Jalvanor.Datasets.NBM
Imports System.Drawing.Imaging
Imports System.Drawing
Imports Jalvanor.NBM.Presentation
Imports JalvanorGUISupport.CDataStructuresGUI


Partial Class CWordValues
    Inherits CWordBase


    Private Sub ValuesDC3( _
          ByRef Dataset As CDataset, _
          ByRef objApp As Object, _
          ByRef objDoc As Object)

        Dim ColumnCaptions() As String
        Dim ColumnValues()() As String
        Dim ColumnColors()() As Byte = Nothing

        Dim DatasetHeaderDC3 As CDatasetHeaderDC3


        ' DirectCast throws if the header is not a DC3 header.
        DatasetHeaderDC3 = DirectCast(Dataset.DatasetHeader, CDatasetHeaderDC3)

        ' Setup table column captions
        ColumnCaptions = CValuesHelpers.GetColumnCaptionStringsDC3(DatasetHeaderDC3)
        ColumnValues = CValuesHelpers.GetColumnValueStringsDC3(DatasetHeaderDC3, Dataset.SubDatasets, ColumnColors)
        ' The stops go on the last paragraph, where the helpers below write.
        Dim IStartPara As Integer = objDoc.Paragraphs.Count
        ' table column indentation
        With objDoc.Paragraphs(IStartPara).Range
            .Font.Bold = True

            ' Definiert den Pointer initial (TabStop je Column)
            With .ParagraphFormat
                ' The right-aligned stops fall at 4.4, 6.6, 8.8, 11.0, 13.2, 14.7 and 16.2 cm.
                Dim posMargin As Single = objApp.CentimetersToPoints(4.4)
                .TabStops.Add(Position:=posMargin, Alignment:=2)
                posMargin = posMargin + objApp.CentimetersToPoints(2.2)   'level 1 EF caption
                .TabStops.Add(Position:=posMargin, Alignment:=2)
                posMargin = posMargin + objApp.CentimetersToPoints(2.2)
                .TabStops.Add(Position:=posMargin, Alignment:=2)  'level 2 EF values
                posMargin = posMargin + objApp.CentimetersToPoints(2.2)
                .TabStops.Add(Position:=posMargin, Alignment:=2)  'level 3 EF caption
                posMargin = posMargin + objApp.CentimetersToPoints(2.2)
                .TabStops.Add(Position:=posMargin, Alignment:=2)  'level 3 EF values

                ''Stufe zusätzlich einrückung wenn caption länge > limit
                posMargin = posMargin + objApp.CentimetersToPoints(1.5)
                .TabStops.Add(Position:=posMargin, Alignment:=2)  'level 4 EF caption
                posMargin = posMargin + objApp.CentimetersToPoints(1.5)
                .TabStops.Add(Position:=posMargin, Alignment:=2)  'level 4 EF values
            End With
        End With

        ' write table column captions (first level)
        ColumnCaptionsHelper(objDoc, ColumnCaptions, False, False)
        ColumnValuesHelper(objDoc, ColumnValues, False, False, Dataset.CountSubDataset, ColumnColors, 1)

    End Sub 'Values

    Private Sub ValuesDCT( _
        ByRef Dataset As CDataset, _
        ByRef objApp As Object, _
        ByRef objDoc As Object)

        Dim ColumnCaptions() As String
        Dim ColumnValues()() As String
        Dim ColumnColors()() As Byte = Nothing
        Dim objRange As Object

        Dim DatasetHeaderDCT As CDatasetHeaderDCT
        Dim IStartPara As Integer
        Dim posMargin As Single
        Dim withGPSAbstract As Boolean

        DatasetHeaderDCT = DirectCast(Dataset.DatasetHeader, CDatasetHeaderDCT)
        ' Position columns only appear when the setting is on and the dataset has GPS data; the
        ' tab stops and the helper call below must follow the same flag.
        withGPSAbstract = CApplicationSettings.GPSDataSubDatasetsVisible And DatasetHeaderDCT.HasGPS


        ' Setup table column captions
        ColumnCaptions = CValuesHelpers.GetColumnCaptionStringsDCT(DatasetHeaderDCT, withGPSAbstract)

        ColumnValues = CValuesHelpers.GetColumnValueStringsDCT(DatasetHeaderDCT, Dataset.SubDatasets, ColumnColors, withGPSAbstract)

        IStartPara = objDoc.Paragraphs.Count

        ' table column indentation
        objDoc.Paragraphs(IStartPara).Range.Font.Bold = True
        If CType(DatasetHeaderDCT, CDatasetHeader).TempZoomed Then
            objRange = objDoc.Paragraphs(IStartPara).Range
            objRange.Font.Color = CWord.wdColorRed
            objRange.InsertAfter(CDictionary.GetDictionaryEntry("labelDSZoomed"))
            objRange.InsertParagraphAfter()
            objRange = Nothing
            ' InsertParagraphAfter created a new paragraph, so the caption goes into the next one
            ' and not behind the zoomed notice.
            IStartPara += 1
        End If
        objRange = objDoc.Paragraphs(IStartPara).Range
        ' Word colors are BGR values, so &H999999 is a mid grey and vbRed (&HFF) is red.
        objRange.Font.Color = &H999999
        objRange.InsertAfter(CValuesHelpers.GetTableCaptionDCT(DatasetHeaderDCT, Dataset.SubDatasets.Count))
        objRange.InsertParagraphAfter()
        ' The second paragraph mark leaves a blank line between the caption and the table.
        objRange.InsertParagraphAfter()
        objRange = Nothing

        ' The last paragraph is the new empty one, so the bold font and tab stops below do not
        ' touch the caption.
        IStartPara = objDoc.Paragraphs.Count
        ' table column indentation
        With objDoc.Paragraphs(IStartPara).Range.Font
            ' &HFF000000 is Word's automatic color, which undoes the red and grey used above so
            ' the column lines print in the default color.
            .Color = &HFF000000
            .Bold = True
        End With

        ' Definiert den Pointer initial (TabStop je Column)
        With objDoc.Paragraphs(IStartPara).Range.ParagraphFormat
            ' The stops are cumulative, giving 1.2, 7.7, 10.2, 13.4 and 15.4 cm, then 17.9, 20.4
            ' and 22.9 cm with GPS data and altitude. The first stop is left-aligned (0) and the
            ' rest are right-aligned (2).
            posMargin = objApp.CentimetersToPoints(1.2)
            .TabStops.Add(Position:=posMargin, Alignment:=0)
            posMargin = posMargin + objApp.CentimetersToPoints(6.5)
            .TabStops.Add(Position:=posMargin, Alignment:=2)
            posMargin = posMargin + objApp.CentimetersToPoints(2.5)
            .TabStops.Add(Position:=posMargin, Alignment:=2)
            posMargin = posMargin + objApp.CentimetersToPoints(3.2)
            .TabStops.Add(Position:=posMargin, Alignment:=2)
            posMargin = posMargin + objApp.CentimetersToPoints(2)
            .TabStops.Add(Position:=posMargin, Alignment:=2)

            If withGPSAbstract Then
                posMargin = posMargin + objApp.CentimetersToPoints(2.5)  'GPS Header EF caption
                .TabStops.Add(Position:=posMargin, Alignment:=2)
                posMargin = posMargin + objApp.CentimetersToPoints(2.5)  'GPS Header EF values
                .TabStops.Add(Position:=posMargin, Alignment:=2)
                If DatasetHeaderDCT.HasValidGPSAltitude Then
                    posMargin = posMargin + objApp.CentimetersToPoints(2.5)  'GPS AltitudeEF caption
                    .TabStops.Add(Position:=posMargin, Alignment:=2)
                End If
            End If

        End With
        If withGPSAbstract Then
            ColumnValuesHelperWithCaption(objApp, objDoc, ColumnCaptions, ColumnValues, True, DatasetHeaderDCT.HasValidGPSAltitude, Dataset.CountSubDataset, ColumnColors, 2)
        Else
            ColumnValuesHelperWithCaption(objApp, objDoc, ColumnCaptions, ColumnValues, False, False, Dataset.CountSubDataset, ColumnColors, 2)
        End If

    End Sub 'Values

End Class
