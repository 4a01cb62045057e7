Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Diagnostics
Imports Jalvanor.Datasets.NBM
Imports Microsoft.Win32


Public Class CWord

    ''' <summary>
    ''' The document is driven late-bound through Object, so Word's enumeration values are declared
    ''' here by hand.
    ''' </summary>
    Friend Const wdColorAutomatic As Integer = -16777216
    Friend Const wdColorRed As Integer = 255
    Friend Const wdColorGray40 As Integer = 10066329 ' &H999999
    Friend Const wdHeaderFooterPrimary As Integer = 1
    Friend Const wdHeaderFooterFirstPage As Integer = 2
    Friend Const wdBorderBottom As Integer = -3
    Friend Const wdBorderTop As Integer = -1
    Friend Const wdLineStyleNone As Integer = 0
    Friend Const wdLineStyleSingle As Integer = 1
    Friend Const wdLineWidth025pt As Integer = 2
    Friend Const wdLineWidth050pt As Integer = 4
    Friend Const wdPageBreak As Integer = 7
    Friend Const wdSectionBreakNextPage As Integer = 2
    Friend Const wdOrientLandscape As Integer = 1
    Friend Const wdOrientPortrait As Integer = 0
    Friend Const wdAlignTabCenter As Integer = 1
    Friend Const wdAlignTabLeft As Integer = 0
    Friend Const wdAlignTabRight As Integer = 2
    Friend Const wdAlignParagraphCenter As Integer = 1
    Friend Const wdAlignParagraphLeft As Integer = 0
    Friend Const wdAlignParagraphRight As Integer = 2
    Friend Const wdFieldPage As Integer = 33
    Friend Const wdWrapBoth As Integer = 0
    Friend Const wdWrapNone As Integer = 3
    Friend Const wdRelativeHorizontalPositionPage As Integer = 1
    Friend Const wdRelativeVerticalPositionPage As Integer = 1
    Friend Const wdCollapseEnd As Integer = 0
    Friend Const wdCollapseStart As Integer = 1
    Friend Const wdStatisticLines As Integer = 1
    Friend Const msoShapeRectangle As Integer = 1
    Friend Const wdToggle As Integer = 9999998
    Friend Const wdCharacter As Integer = 1
    Friend Const wdPageView As Integer = 3

    Friend Const wdNumberOfPagesInDocument As Integer = 4

    Friend Const wdMaxBitmapResolution As Integer = 220 'resolution is max 220 ppi
    Friend Const wdMaxBitmapWidth As Integer = 350 'value in millimeter
    Friend Const wdMaxBitmapHeight As Integer = 150 'value in millimeter
    Friend Const FontName As String = "Arial"

    ''' <summary>
    ''' These are set only while OpenWordHelper runs. Every helper that uses them must be called
    ''' inside that loop.
    ''' </summary>
    Private Shared objApp, objDoc As Object
    Private Shared m_Datasets As CDataset()
    Private Shared m_JalvanorLogo As Image

    Friend Shared m_strTempPicturePath As String = String.Empty
    Friend Shared ProgressBox As ExportImportProgressBox


#Region "Word Interop"

    Public Shared Function IsWordAvailable() As Boolean

        Dim bAvailable As Boolean = False
        Try
            ' A missing key throws on the chained OpenSubKey calls, and an unexpected value fails
            ' Integer.Parse. Either way the result is False.
            Dim oCurVer As Object = Registry.ClassesRoot.OpenSubKey("Word.Application").OpenSubKey("CurVer").GetValue(String.Empty)
            If oCurVer IsNot Nothing Then
                Dim intRevision As Integer = Integer.Parse(CStr(oCurVer).Replace("Word.Application.", String.Empty))
                If intRevision >= 9 Then 'MSO95=8, MSO97=9, MSO2000=9, MSO2002=10, MSO2003=11, MSO2007=12
                    bAvailable = True
                End If
            End If
        Catch
        End Try
        Return bAvailable
    End Function

    Public Shared Sub OpenWord(ByRef Datasets As CDataset(), _
                               JalvanorLogo As Image)
        Dim iSubDatasetCount As Integer = 0
        m_Datasets = Datasets
        m_JalvanorLogo = JalvanorLogo

        ' The total of sub-datasets across all datasets sets the size of the progress range.
        For Each oDataset As CDataset In Datasets
            iSubDatasetCount += oDataset.CountSubDataset
        Next

        m_strTempPicturePath = Path.GetTempPath & "NBM_TS_WordExportPicture.bmp"

        ProgressBox = New ExportImportProgressBox
        ProgressBox.ShowModalExportSubs(AddressOf OpenWordHelper, iSubDatasetCount)

        ' One temp bitmap file is shared by all datasets. It is removed only after every document
        ' has been built.
        If File.Exists(m_strTempPicturePath) Then
            File.Delete(m_strTempPicturePath)
        End If

        m_strTempPicturePath = String.Empty

        m_Datasets = Nothing
        m_JalvanorLogo = Nothing
        ProgressBox = Nothing

    End Sub

    Public Shared Sub OpenWordHelper()

        Dim oWordobjects As New List(Of CWordBase)(5)
        oWordobjects.AddRange(New CWordBase() {New CWordInfo, _
                                               New CWordValues, _
                                               New CWordChart, _
                                               New CWordPictures, _
                                               New CWordGeneral})
        ' The comparer, not the order of the list above, decides the order in which the report
        ' parts write.
        oWordobjects.Sort(New CWordBase.Comparer)

        For i As Integer = 0 To m_Datasets.Length - 1

            ' Each dataset gets its own Word instance and document.
            objApp = CreateObject("Word.Application")
            objDoc = objApp.Documents.Add()
            objDoc.ActiveWindow.View.Type = wdPageView

            ' This is reset for every dataset so each new document starts with a first page.
            CWordBase.fFirstPage = True

            'Objektcode
            PageSettings()
            PageHeader(m_Datasets(i), m_JalvanorLogo)
            For Each oWordObject As CWordBase In oWordobjects
                oWordObject.OpenDataset(m_Datasets(i), objApp, objDoc)
            Next
            FirstPageCaption()

            ' The document is handed over to the user still open. Only this code's references are
            ' dropped.
            objApp.Visible = True
            objDoc.UserControl = True
            objDoc = Nothing
            objApp = Nothing
        Next

    End Sub

    Private Shared Sub FirstPageCaption()

        objApp.Selection.Start = 1
        objApp.Selection.End = 1

        ' A rectangle of 6 x 1 cm holds the report title.
        Dim oShape As Object = objDoc.Shapes.AddShape(1, _
                           0, _
                           0, _
                           objApp.CentimetersToPoints(6), _
                           objApp.CentimetersToPoints(1))

        With oShape.TextFrame
            With .TextRange.Font
                .Name = FontName
                .Size = 16
                .Bold = True
            End With

            With .TextRange.ParagraphFormat
                .Alignment = wdAlignParagraphCenter
            End With

            .TextRange.InsertAfter(CDictionary.GetDictionaryEntry("PrintReportTitle"))
            .MarginTop = 0
            .MarginBottom = 0
            .MarginLeft = 0
            .MarginRight = 0
        End With

        With oShape
            .Fill.Visible = False
            .Line.Visible = False
            ' Page-relative positioning is set before Left and Top, so those values are measured
            ' from the page edge.
            .RelativeHorizontalPosition = wdRelativeHorizontalPositionPage
            .RelativeVerticalPosition = wdRelativeVerticalPositionPage
        End With

        With objApp.Selection.PageSetup
            ' This centres the box in the text area. On a 21 cm page with 2.5 cm margins: 8 + 2.5
            ' - 3 = 7.5 cm from the left.
            oShape.Left = (.PageWidth - .RightMargin - .LeftMargin) / 2 + .LeftMargin - oShape.Width / 2
            ' The caption shares its top with the logo at the header distance.
            oShape.Top = .HeaderDistance
        End With

    End Sub

    Friend Shared Sub PageSetupPortrait(ByRef PageSetup As Object)
        With PageSetup
            .Orientation = wdOrientPortrait
            .HeaderDistance = objApp.CentimetersToPoints(2.0)

            ' The 4.5 cm top margin leaves room for the header block, which starts 2 cm from the
            ' top.
            .TopMargin = objApp.CentimetersToPoints(4.5)
            .BottomMargin = objApp.CentimetersToPoints(2.0)
            .LeftMargin = objApp.CentimetersToPoints(2.5)
            .RightMargin = objApp.CentimetersToPoints(2.5)

            .DifferentFirstPageHeaderFooter = False
        End With
    End Sub

    Friend Shared Sub PageSetupLandscape(ByRef PageSetup As Object)
        With PageSetup
            .Orientation = wdOrientLandscape
            .HeaderDistance = objApp.CentimetersToPoints(2.0)

            .TopMargin = objApp.CentimetersToPoints(4.5)
            .BottomMargin = objApp.CentimetersToPoints(2.0)
            .LeftMargin = objApp.CentimetersToPoints(2.5)
            .RightMargin = objApp.CentimetersToPoints(2.5)

            .DifferentFirstPageHeaderFooter = False
        End With
    End Sub

    Private Shared Sub PageSettings()

        'VoreinstellungenSeiten
        Dim oPageSetup As Object = objDoc.PageSetup
        PageSetupPortrait(oPageSetup)
        With objDoc.Sections(1).Range
            .Font.Name = FontName
            .Font.Size = 9
            .ParagraphFormat.SpaceAfter = 0
            .ParagraphFormat.SpaceBefore = 0
        End With

    End Sub

    Private Shared Sub PageHeader(ByRef Dataset As CDataset, JalvanorLogo As Image)

        Dim sText As String
        Dim bPicInserted As Boolean = False
        Dim frame As Boolean = False
        Dim header As Object = objDoc.Sections(1).Headers(wdHeaderFooterPrimary)
        Dim rngHeader As Object = header.Range

        Dim datetime As DateTime = CValuesChartHelpers.CalcCorrectedDateTime(Dataset)

        'Logo
        Dim imgJalvanorLogo As Image
        ' This placeholder is replaced in every branch except "No Logo", where frame stays True
        ' and nothing is inserted.
        Dim bmpLogo As New Bitmap(10, 10)
        If CApplicationSettings.PathReportLogo = "Default Logo (Jalvanor Logo)" Then
            imgJalvanorLogo = JalvanorLogo
            bmpLogo.Dispose()
            bmpLogo = New Bitmap(imgJalvanorLogo)
        ElseIf CApplicationSettings.PathReportLogo = "No Logo" Then
            frame = True
        Else
            bmpLogo.Dispose()
            Try
                bmpLogo = New Bitmap(CApplicationSettings.PathReportLogo)
            Catch ex As Exception
                System.Diagnostics.Trace.WriteLine("0021" & vbTab & ex.GetType.ToString)
                Trace.Flush()
                imgJalvanorLogo = JalvanorLogo
                bmpLogo = New Bitmap(imgJalvanorLogo)
            End Try
        End If

        Try
            If frame = False Then
                Dim imgReportLogo As Image = bmpLogo
                Try
                    AutoSizeImage(bmpLogo, wdMaxBitmapResolution, wdMaxBitmapWidth, wdMaxBitmapHeight, imgReportLogo)
                    imgReportLogo.Save(m_strTempPicturePath, ImageFormat.Bmp)
                Finally
                    If imgReportLogo IsNot bmpLogo Then imgReportLogo.Dispose()
                End Try

                bPicInserted = True
            End If
        Catch
        Finally
            bmpLogo.Dispose()
        End Try

        If bPicInserted Then
            Dim oPic As Object = header.Shapes.AddPicture(FileName:=m_strTempPicturePath)
            If Not oPic Is Nothing Then
                With oPic
                    With .WrapFormat
                        .Type = wdWrapNone '3
                        .Side = wdWrapBoth '0
                    End With
                    .RelativeHorizontalPosition = wdRelativeHorizontalPositionPage
                    .RelativeVerticalPosition = wdRelativeVerticalPositionPage
                    ' Place the logo at the left margin and header distance, so page setup must
                    ' run before this.
                    .Left = objDoc.PageSetup.LeftMargin
                    .Top = objDoc.PageSetup.HeaderDistance
                    .LockAspectRatio = True
                    ' LockAspectRatio makes the other side follow. Both caps are checked because
                    ' after the width cap the height can still be above 1.5 cm.
                    If .Width > objApp.CentimetersToPoints(3.5) Then
                        .Width = objApp.CentimetersToPoints(3.5)
                    End If
                    If .Height > objApp.CentimetersToPoints(1.5) Then
                        .Height = objApp.CentimetersToPoints(1.5)
                    End If
                End With
            End If
        End If

        With rngHeader
            .Font.Name = FontName
            .Font.Size = 9
            .ParagraphFormat.Alignment = wdAlignParagraphRight
            .ParagraphFormat.TabStops.ClearAll()
            ' Each line reads label, tab, value, with the value right-aligned at 3.8 cm.
            .ParagraphFormat.TabStops.Add(Position:=objApp.CentimetersToPoints(3.8), _
                                          Alignment:=wdAlignTabRight)

            ' The contents of the header are the same for DateTime and osci screen captures
            sText = CDictionary.GetDictionaryEntry("labelDSHeaderDate") + vbTab
            sText = sText + datetime.ToString(CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo()) + vbCrLf
            sText = sText + CDictionary.GetDictionaryEntry("labelDSHeaderTime") + vbTab
            sText = sText + datetime.ToString(CApplicationSettings.TimeFormat, CSharedObjects.DateTimeFormatInfo()) + vbCrLf
            sText = sText + CDictionary.GetDictionaryEntry("PrintReportPage") + vbTab
            .InsertAfter(sText)

            ' Collapsing to the end makes the page field go after the last tab instead of
            ' replacing the header text.
            .Collapse(wdCollapseEnd)
            objDoc.Fields.Add(rngHeader, wdFieldPage)
        End With
    End Sub

    ''' <summary>
    ''' Fits the image into the pixel box given by the mm limits at the capped resolution and
    ''' returns the copy through newBitmap. The source image is not changed.
    ''' </summary>
    Private Shared Sub AutoSizeImage(ByVal oBitmap As Image, ByVal maxPPI_Resolution As Integer, ByVal maxWidthIn_mm As Integer, ByVal maxHeightIn_mm As Integer, ByRef newBitmap As Bitmap)
        Dim maxWidth As Integer = 0
        Dim maxHeight As Integer = 0
        Dim maxRatio As Single = 0.0

        Dim horizontalResolution As Integer = CInt(oBitmap.HorizontalResolution)
        Dim verticalResolution As Integer = CInt(oBitmap.VerticalResolution)

        CalcMaxWidthHeightResolution(maxPPI_Resolution, maxWidthIn_mm, maxHeightIn_mm, horizontalResolution, verticalResolution, maxWidth, maxHeight, maxRatio)

        Dim originalWidth As Integer = oBitmap.Width
        Dim originalHeight As Integer = oBitmap.Height

        Dim originalRatio As Single = CSng(originalWidth / originalHeight)

        If originalWidth > maxWidth Or originalHeight > maxHeight Then
            ' Images no wider in ratio than the limit box are bound by height, and wider ones by
            ' width.
            If originalRatio <= maxRatio Then
                ' The chosen resolution would make the original height just fit the maximum. E.g.
                ' a height of 300 px gives 254 / 150 * 300 = 508, plus 1 = 509, which the next
                ' call clamps back to 220.
                verticalResolution = CInt(Math.Floor(CDbl(254 / maxHeightIn_mm * originalHeight)) + 1)
                horizontalResolution = verticalResolution
            Else
                horizontalResolution = CInt(Math.Floor(CDbl(254 / maxWidthIn_mm * originalWidth)) + 1)
                verticalResolution = horizontalResolution
            End If

            ' This recomputes the limits with the new resolution. When the clamp brings it back to
            ' the cap, the limits match the first pass and the image is scaled down below.
            CalcMaxWidthHeightResolution(maxPPI_Resolution, maxWidthIn_mm, maxHeightIn_mm, horizontalResolution, verticalResolution, maxWidth, maxHeight, maxRatio)
        End If

        If originalWidth > maxWidth Or originalHeight > maxHeight Then
            If originalRatio <= maxRatio Then
                ' This keeps the aspect ratio. E.g. 600x300 with a height limit of 129 gives 600 /
                ' (300 / 129) = 258 x 129.
                originalWidth = CInt(originalWidth / (originalHeight / maxHeight))
                originalHeight = maxHeight
            Else
                originalHeight = CInt(originalHeight / (originalWidth / maxWidth))
                originalWidth = maxWidth
            End If

            Dim bmp As New Bitmap(originalWidth, originalHeight)
            bmp.SetResolution(horizontalResolution, verticalResolution)

            Using g As Graphics = Graphics.FromImage(bmp)
                g.InterpolationMode = InterpolationMode.HighQualityBicubic
                g.DrawImage(oBitmap, New Rectangle(0, 0, originalWidth, originalHeight))
                newBitmap = bmp
            End Using
        Else
            ' Images within the limits are still copied into a new bitmap, so the caller always
            ' gets the resolution set here.
            Dim bmp As New Bitmap(originalWidth, originalHeight)
            bmp.SetResolution(horizontalResolution, verticalResolution)

            Using g As Graphics = Graphics.FromImage(bmp)
                g.DrawImage(oBitmap, New Rectangle(0, 0, originalWidth, originalHeight))
                newBitmap = bmp
            End Using
        End If

    End Sub

    Private Shared Sub CalcMaxWidthHeightResolution(ByVal maxPPI_Resolution As Integer, ByVal maxWidthIn_mm As Integer, ByVal maxHeightIn_mm As Integer, ByRef imgHorizontalResolution As Integer, ByRef imgVerticalResolution As Integer, ByRef maxWidth As Integer, ByRef maxHeight As Integer, ByRef maxRatio As Single)

        ' Resolutions are capped at maxPPI_Resolution, and the capped values are passed back
        ' through ByRef.
        If imgHorizontalResolution > maxPPI_Resolution Then
            imgHorizontalResolution = maxPPI_Resolution
        End If

        If imgVerticalResolution > maxPPI_Resolution Then
            imgVerticalResolution = maxPPI_Resolution
        End If

        ' With the defaults of 350, 150 and 220 ppi: width limit floor(350 / 254 * 220) = 303 px,
        ' height limit floor(150 / 254 * 220) = 129 px, ratio about 2.35.
        maxWidth = CInt(Math.Floor(CDbl(maxWidthIn_mm / 254 * imgHorizontalResolution)))
        maxHeight = CInt(Math.Floor(CDbl(maxHeightIn_mm / 254 * imgVerticalResolution)))

        maxRatio = CSng(maxWidth / maxHeight)

    End Sub
    
#End Region

End Class
