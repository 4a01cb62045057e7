Imports Jalvanor.Datasets.NBM
Imports Jalvanor.Datasets


Partial Friend Class CWordValues
    Inherits CWordBase


#Region "Private Functions"

    ''' <summary>
    ''' Writes a WPH/WPH2 dataset: optional red zoom label, gray caption, bold headings on fixed
    ''' tab stops, then the values.
    ''' </summary>
    Private Sub ValuesWPH_WPH2( _
            ByRef Dataset As CDataset, _
            ByRef objApp As Object, _
            ByRef objDoc As Object, _
            ByRef fSubGPSDataAvailable As Boolean)

        Dim arrColumnCaptions() As String
        Dim arrColumnValues()() As String

        ' Starts as Nothing and is handed to the value helper and then to the column writer.
        Dim arrColumnHints()() As Byte = Nothing

        Dim Paragraphindex As Integer

        ' DirectCast throws InvalidCastException if the header is not a CDatasetHeaderWPH.
        Dim HDWPH As CDatasetHeaderWPH = _
            DirectCast(Dataset.DatasetHeader, CDatasetHeaderWPH)

        ' Uses And, not AndAlso, so HasGPS is read even when the setting is off. GPS columns
        ' appear only when both are true.
        Dim HasGPSData As Boolean = _
            CApplicationSettings.GPSDataSubDatasetsVisible _
            And HDWPH.HasGPS

        arrColumnCaptions = _
            CValuesHelpers.GetColumnCaptionStringsWPH(HDWPH, _
                                                      HasGPSData)

        arrColumnValues = _
            CValuesHelpers.GetColumnValueStringsWPH(HDWPH, _
                                                    Dataset.SubDatasets, _
                                                    arrColumnHints, _
                                                    HasGPSData, _
                                                    fSubGPSDataAvailable)


        'Number of paragraph
        Paragraphindex = objDoc.Paragraphs.Count

        ' Running tab position in points.
        Dim nTABcorr As Single

        'Headline
        'set font attributes
        objDoc.Paragraphs(Paragraphindex).Range.Font.Bold = True

        'Header Information
        If HDWPH.TempZoomed Then
            'Create an entry for the ZOOM information in the document header
            With objDoc.Paragraphs(Paragraphindex).Range
                ' Word colours are BGR values, so 255 is red.
                .Font.Color = 255
                .InsertAfter(CDictionary.GetDictionaryEntry("labelDSZoomed"))
                .InsertParagraphAfter()
            End With

            'Mark the Datset as "ZOOMED" with increment of Paragraphs
            Paragraphindex = Paragraphindex + 1
        End If

        ' This is either the original last paragraph or, when zoomed, the empty paragraph that
        ' follows the zoom label.
        With objDoc.Paragraphs(Paragraphindex).Range
            'Set font to gray (for the Tablecaption)
            .Font.Color = &H999999
            .InsertAfter(CValuesHelpers.GetTableCaptionWPH(HDWPH, _
                                                        Dataset.SubDatasets.Count))
            ' Two paragraph marks end the caption and leave an empty last paragraph for the
            ' column headings, which Paragraphs.Count then selects.
            .InsertParagraphAfter()
            .InsertParagraphAfter()
        End With

        'increment "Paragraphs"
        Paragraphindex = objDoc.Paragraphs.Count

        'configuration of Columncaptions
        With objDoc.Paragraphs(Paragraphindex).Range.Font
            'set font to automatic color
            .Color = -16777216
            'set font attributes of columncaption 
            .Bold = True
        End With

        'set formatting (fixed TABSTOPs) for the columncaption
        With objDoc.Paragraphs(Paragraphindex).Range.ParagraphFormat

            ' Tab positions add up from the left margin: 1.2 cm, 8.2 cm and 11.8 cm, then
            ' 14.3, 16.8 and 19.3 cm for the GPS columns. CentimetersToPoints converts each to
            ' points (1.2 cm is about 34 pt).
            nTABcorr = objApp.CentimetersToPoints(1.2)

            ' Alignment 0 is a left tab in Word and 2 is a right tab, so the value columns
            ' line up on their right edge.
            .TabStops.Add( _
                Position:=nTABcorr, _
                 Alignment:=0)
            nTABcorr = nTABcorr + objApp.CentimetersToPoints(7.0)

            .TabStops.Add( _
                Position:=nTABcorr, _
                Alignment:=2)
            nTABcorr = nTABcorr + objApp.CentimetersToPoints(3.6)

            .TabStops.Add( _
                Position:=nTABcorr, _
                Alignment:=2)

            If HasGPSData Then

                'Longitude
                nTABcorr = nTABcorr + objApp.CentimetersToPoints(2.5)

                .TabStops.Add( _
                    Position:=nTABcorr, _
                    Alignment:=2)

                'Latitude
                nTABcorr = nTABcorr + objApp.CentimetersToPoints(2.5)

                .TabStops.Add( _
                    Position:=nTABcorr, _
                    Alignment:=2)

                ' The altitude tab stop is added only inside the GPS branch, so the
                ' HasValidGPSAltitude value passed to the column writer must follow the same
                ' rule or columns shift.
                If HDWPH.HasValidGPSAltitude Then
                    nTABcorr = nTABcorr + objApp.CentimetersToPoints(2.5)

                    .TabStops.Add( _
                        Position:=nTABcorr, _
                        Alignment:=2)

                End If

            End If

        End With

        ' Column Values
        If HasGPSData Then
            ' The GPS and altitude flags passed here must match the tab stops set above.
            ColumnValuesHelperWithCaption(objApp, objDoc, _
                                arrColumnCaptions, arrColumnValues, _
                                True, HDWPH.HasValidGPSAltitude, _
                                Dataset.CountSubDataset, _
                                arrColumnHints, _
                                CWordTableEnumBase.ColumnSlotType.WPH_WPH2)
        Else
            ColumnValuesHelperWithCaption(objApp, objDoc, _
                                arrColumnCaptions, arrColumnValues, _
                                False, False, _
                                Dataset.CountSubDataset, _
                                arrColumnHints, _
                                CWordTableEnumBase.ColumnSlotType.WPH_WPH2)
        End If

    End Sub


    ''' <summary>
    ''' Writes a WPV dataset with a gray caption and three fixed tab stops, with no GPS columns.
    ''' </summary>
    Private Sub ValuesWPV( _
            ByRef Dataset As CDataset, _
            ByRef objApp As Object, _
            ByRef objDoc As Object)

        Dim arrColumnCaptions() As String
        Dim arrColumnValues()() As String

        Dim arrColumnHints()() As Byte = Nothing

        Dim HDWPV As CDatasetHeaderWPV = _
            DirectCast(Dataset.DatasetHeader, CDatasetHeaderWPV)

        arrColumnCaptions = _
            CValuesHelpers.GetColumnCaptionStringsWPV(HDWPV)

        arrColumnValues = _
            CValuesHelpers.GetColumnValueStringsWPV(HDWPV, _
                                                        arrColumnHints)


        Dim Paragraphindex As Integer
        Dim Tablecaptiontext As String = _
            CValuesHelpers.GetTableCaptionWPV(HDWPV)

        'Configuration of the Tablecaption (name of the Dataset)
        'Number of paragraph
        Paragraphindex = objDoc.Paragraphs.Count

        Dim nTABcorr As Single

        'Headline
        'set font attributes
        objDoc.Paragraphs(Paragraphindex).Range.Font.Bold = True


        With objDoc.Paragraphs(Paragraphindex).Range
            'set font to gray (for the Tablecaption)
            .Font.Color = &H999999
            .InsertAfter(Tablecaptiontext)
            .InsertParagraphAfter()
            .InsertParagraphAfter()
        End With

        'increment "Paragraphs"
        Paragraphindex = objDoc.Paragraphs.Count

        'configuration of Columncaptions
        With objDoc.Paragraphs(Paragraphindex).Range.Font
            'set font to automatic color
            .Color = -16777216
            'set font attributes of columncaption 
            .Bold = True
        End With

        With objDoc.Paragraphs(Paragraphindex).Range
            .Font.Bold = True

            'set formatting (fixed TABSTOPs) for the columncaption
            With .ParagraphFormat
                ' Tab stops at 4.2 cm, 11.8 cm and 15.9 cm.
                nTABcorr = objApp.CentimetersToPoints(4.2)

                .TabStops.Add( _
                    Position:=nTABcorr, _
                     Alignment:=0)
                nTABcorr = nTABcorr + objApp.CentimetersToPoints(7.6)

                .TabStops.Add( _
                    Position:=nTABcorr, _
                    Alignment:=2)
                nTABcorr = nTABcorr + objApp.CentimetersToPoints(4.1)

                .TabStops.Add( _
                    Position:=nTABcorr, _
                    Alignment:=2)
            End With
        End With

        'write Columncaptions 
        ColumnCaptionsHelper(objDoc, arrColumnCaptions, False, False)

        ' The column headings are written first so the values follow them in the document.
        ColumnValuesHelper(objDoc, arrColumnValues, False, False, _
                        Dataset.CountSubDataset, arrColumnHints, _
                        CWordTableEnumBase.ColumnSlotType.WPV)

    End Sub

#End Region

End Class
