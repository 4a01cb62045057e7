/*
 * Holds the program's user-interface text as string-to-string lookups in two static dictionaries,
 * with no instance state. CreateDefaultDictionary allocates DefaultDictionary and fills it.
 * Partway through, it hands the same instance to the private CreateDefaultDictionary1. Keys are
 * either literal strings or the ToString() of teNBM members. GetDictionaryEntry and ContainsKey
 * look in VariableDictionary first and only then in DefaultDictionary, so a VariableDictionary
 * entry under the same key replaces the default text. Both lookups dereference VariableDictionary
 * directly, and nothing in this class assigns it, so it must be set and CreateDefaultDictionary
 * run before the first lookup.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using Jalvanor.Constants.NBM;

namespace Jalvanor.NBM_TS
{
  /// <summary>
  /// Module to maintain a text database.
  /// All text, standard buttons and table column header names are resident in one dictionary.
  /// The dictionary can be extended with project specific entries; e.g. default entries are overwritten.
  /// </summary>
  public static class CDictionary
  {
    // Insert key-value pairs with upper case for new features, so that it's easy to distinguish revised or default keys/values from non-revised ones; e.g. "LimitValueIndicationStnd"

    #region Dictionaries

    /// <summary>
    /// have to be initialized by CreateDefaultDictionary before use
    /// </summary>
    public static Dictionary<string, string> DefaultDictionary;

    /// <summary>
    /// variable dictionary
    /// </summary>
    public static Dictionary<string, string> VariableDictionary;

    #endregion

    #region Init

    /// <summary>
    /// CreateDefaultDictionary
    /// </summary>
    public static void CreateDefaultDictionary()
    {
      // A fresh instance replaces any previous one before the first Add. Calling this method a
      // second time therefore rebuilds the table instead of failing on keys left by the earlier
      // call, and anything added to the old instance is dropped. Because the field is published
      // before filling starts, an exception from a later Add leaves DefaultDictionary assigned but
      // only partly filled. The default string comparer makes keys case-sensitive, so 'buttonOK'
      // and 'ButtonOK' would be two different entries.
      DefaultDictionary = new Dictionary<string, string>();

      #region General buttons and modes

      // Dictionary.Add throws ArgumentException when the key is already present. Every key added
      // here and in CreateDefaultDictionary1 must therefore be unique across both methods; one
      // duplicate ends construction at that Add. For teNBM members the key is the text returned by
      // ToString() on that member, so a literal key spelled the same way collides just like a
      // repeated member would.
      DefaultDictionary.Add(teNBM.OK.ToString(), "OK");
      DefaultDictionary.Add(teNBM.NOR.ToString(), "Normal");
      DefaultDictionary.Add(teNBM.XYZ.ToString(), "XYZ");
      DefaultDictionary.Add(teNBM.HST.ToString(), "History");
      DefaultDictionary.Add(teNBM.MON.ToString(), "Monitor");
      DefaultDictionary.Add(teNBM.SPA.ToString(), "Spatial Avg");
      DefaultDictionary.Add(teNBM.CON.ToString(), "Conditional");
      DefaultDictionary.Add(teNBM.TIM.ToString(), "Timer");
      DefaultDictionary.Add(teNBM._STD_MEASUREMENT_550.ToString(), "Standard");
      // Literal key rather than a teNBM member, and matching is case-sensitive, so only the exact
      // upper-case string 'CORRUPT' finds this entry.
      DefaultDictionary.Add("CORRUPT", "corrupt");
      DefaultDictionary.Add(teNBM.ModeOn.ToString(), "On");
      DefaultDictionary.Add(teNBM.ModeOff.ToString(), "Off");
      DefaultDictionary.Add(teNBM.FormatFixed.ToString(), "Fixed Notation");
      DefaultDictionary.Add(teNBM.FormatEngineering.ToString(), "Engineering Notation");
      DefaultDictionary.Add(teNBM.UnitVM.ToString(), "V/m and A/m");
      DefaultDictionary.Add(teNBM.UnitSelected.ToString(), "Selected");
      // MeasActualRT here and ACT below both map to 'Actual', and MeasAverageRT/AVG and
      // MeasMaxHoldRT/MAX share texts the same way. They stay separate keys, so a
      // VariableDictionary override for one of them leaves its partner showing the default.
      DefaultDictionary.Add(teNBM.MeasActualRT.ToString(), "Actual");
      DefaultDictionary.Add(teNBM.MeasAverageRT.ToString(), "Average");
      DefaultDictionary.Add(teNBM.MeasMaxHoldRT.ToString(), "Max Hold");
      DefaultDictionary.Add(teNBM.MeasMaxAvgRT.ToString(), "Max Avg");
      DefaultDictionary.Add(teNBM.ACT.ToString(), "Actual");	// result and field types as datasets carry them
      DefaultDictionary.Add(teNBM.AVG.ToString(), "Average");
      DefaultDictionary.Add(teNBM.MAX.ToString(), "Max Hold");
      // Maximum, Minimum and the combined 'Max, Avg, Min' are distinct from the Max Hold and Max
      // Avg texts above. Each teNBM member gets its own key even where the wording is close.
      DefaultDictionary.Add(teNBM.MeasMax.ToString(), "Maximum");
      DefaultDictionary.Add(teNBM.MeasMin.ToString(), "Minimum");
      DefaultDictionary.Add(teNBM.MeasIntervalAVG.ToString(), "Interval AVG");
      DefaultDictionary.Add(teNBM.MeasMaxAvgMin.ToString(), "Max, Avg, Min");
      // FieldE/FieldH and the shorter E/H members a few entries down carry identical texts under
      // distinct keys. Overriding one of a pair therefore leaves the other at 'E-Field' or
      // 'H-Field'.
      DefaultDictionary.Add(teNBM.FieldE.ToString(), "E-Field");
      DefaultDictionary.Add(teNBM.FieldH.ToString(), "H-Field");
      DefaultDictionary.Add(teNBM.FieldS.ToString(), "S-Field");
      DefaultDictionary.Add(teNBM.E.ToString(), "E-Field");
      DefaultDictionary.Add(teNBM.H.ToString(), "H-Field");

      // ParFactory and ParUser are the last enum-keyed entries in this region. From here on the
      // region uses literal keys, which must not coincide with any teNBM member's ToString() text.
      DefaultDictionary.Add(teNBM.ParFactory.ToString(), "Factory");
      DefaultDictionary.Add(teNBM.ParUser.ToString(), "User");
      // The '\n' escapes become real newline characters at compile time, so the stored message
      // already contains its line breaks. GetDictionaryEntry returns it with those breaks intact.
      DefaultDictionary.Add("CommPortInUse", "Selected COM port is already in use by another application.");
      DefaultDictionary.Add("CommPortError", "COM port error.\nUnable to maintain connection.");
      DefaultDictionary.Add("CommReadTimeout", "Device doesn't respond to last command.\nUnable to maintain connection.");
      DefaultDictionary.Add("CommParseError", "Device didn't respond to last command in the expected format.\nUnable to maintain connection.");
      DefaultDictionary.Add("CommBattery412", "Device isn't in REMOTE mode anymore.\nUnable to maintain connection.");
      // The trailing space after the colon belongs to the stored value and is returned unchanged.
      // Any trimming or joining with other text is left to the caller, and a replacement text has
      // to supply its own spacing.
      DefaultDictionary.Add("Battery", "Battery: ");
      DefaultDictionary.Add("PrintReportTitle", "Test Report");
      DefaultDictionary.Add("PrintReportPage", "Page");
      // Status messages and dataset header labels follow. The header labels mix values ending in a
      // colon ('Model:', 'S/N:', 'Freq:') with values without one ('Date', 'Probe'); the
      // punctuation is part of each value, not added by the lookup.
      DefaultDictionary.Add("labelMsgsConnecting", "Establishing the connection, please wait ...");
      DefaultDictionary.Add("labelMsgsDisconnected", "Please connect the device and press <Connect>.");
      DefaultDictionary.Add("labelMsgsNoDataset", "No data selected for viewing.");
      DefaultDictionary.Add("labelMsgsNoGraphic", "Dataset can't be displayed as a graph.");
      DefaultDictionary.Add("labelDSHeaderDate", "Date");
      DefaultDictionary.Add("labelDSHeaderTime", "Time");
      DefaultDictionary.Add("labelDSHeaderDevice", "Meter");
      DefaultDictionary.Add("labelDSHeaderModel", "Model:");
      DefaultDictionary.Add("labelDSHeaderSN", "S/N:");
      DefaultDictionary.Add("labelDSHeaderProbe", "Probe");
      DefaultDictionary.Add("labelDSHeaderFreqCorr", "Correction Frequency");
      DefaultDictionary.Add("labelDSHeaderFreqStnd", "Frequency");
      DefaultDictionary.Add("labelDSHeaderFreq", "Freq:");
      DefaultDictionary.Add("labelDSHeaderLocation", "Coordinates");
      DefaultDictionary.Add("labelDSHeaderLatitude", "Latitude:");
      DefaultDictionary.Add("labelDSHeaderLongitude", "Longitude:");
      // Unlike its neighbours this value starts with a space and is lower case; GetDictionaryEntry
      // returns it exactly as stored.
      DefaultDictionary.Add("labelDSHeaderAltitude", " alt");
      DefaultDictionary.Add("labelDSHeaderCalDueDate", "Calibration Due Date");
      // 'OK' is stored both here and under teNBM.OK at the top of the method. Each key is looked
      // up on its own, so changing one text does not change the other.
      DefaultDictionary.Add("buttonOK", "OK");
      DefaultDictionary.Add("buttonCancel", "Cancel");
      DefaultDictionary.Add("buttonYes", "Yes");
      DefaultDictionary.Add("buttonNo", "No");
      DefaultDictionary.Add("buttonClose", "Close");
      DefaultDictionary.Add("buttonBrowse", "Browse...");

      #endregion

      #region MainWindow

      DefaultDictionary.Add("MainFormTitle", "NBM-TS");

      // Buttons
      DefaultDictionary.Add("buttonItemFile", "&File");
      // The '&' in the preceding '&File' value is an ordinary character in the stored string.
      // Neither lookup method strips or interprets it.
      DefaultDictionary.Add("buttonItemFileToolTip", "File Menu");
      DefaultDictionary.Add("buttonItemFileNew", "New...");
      DefaultDictionary.Add("buttonItemFileOpen", "Open...");
      DefaultDictionary.Add("buttonItemFileZipExport", "Export Database (zip)");
      DefaultDictionary.Add("buttonItemFileZipImport", "Import Database (zip)");
      DefaultDictionary.Add("buttonItemFilePrinterSettings", "Printer Settings...");
      DefaultDictionary.Add("buttonItemFileExit", "Exit");
      DefaultDictionary.Add("buttonItemRestore", "Restore Window Positions");

      // Messages
      DefaultDictionary.Add("SFDNewDatabase", "New Database");
      // The value holds pairs of display text and wildcard pattern separated by '|', the layout
      // .NET file-dialog Filter properties use. An override has to keep that layout: one pair
      // here, so exactly one '|'.
      DefaultDictionary.Add("SFDDatabaseFilter", "Database Files (*.nbd)|*.nbd");
      DefaultDictionary.Add("OFDOpenDatabase", "Open Database");
      // Two description/pattern pairs give four '|'-separated fields: the .nbd pair first, then an
      // all-files pair with the *.* pattern.
      DefaultDictionary.Add("OFDDatabaseFilter", "Database Files (*.nbd)|*.nbd|All Files (*.*)|*.*");
      // The '\n\n' produces an empty line between the two parts of the question. '<Yes>' and
      // '<No>' are literal text inside this value and do not follow any override of the buttonYes
      // or buttonNo entries.
      DefaultDictionary.Add("YouMustHaveDatabase", "There is no database opened!\nTo continue you need to\nopen an existing database or to create a new one.\n\nTo create a new database click on <Yes> otherwise <No>.");
      DefaultDictionary.Add("FileNotValidText", "Can not open file. Unexpected format.");
      DefaultDictionary.Add("NoDeviceFound", "No device found.\nPlease check the connection.");
      DefaultDictionary.Add("DSArchiveInUseText", "Dataset archive is already in use.");
      DefaultDictionary.Add("AboutBoxTitle", "About NBM-TS");
      DefaultDictionary.Add("CalWarningTextDevice", "The meter should be calibrated.");
      DefaultDictionary.Add("CalWarningTextProbe", "The probe should be calibrated.");
      // First value with numbered placeholders: $01$ and $02$ are plain characters in the stored
      // text. Neither GetDictionaryEntry nor ContainsKey replaces them, so the returned string
      // still contains the tokens, and any substitution happens after the lookup returns.
      DefaultDictionary.Add("TimeCorrectionQuestion", "Device Clock: $01$\nPC Clock: $02$\nDo you want to update the device clock?");

      // DockWindows
      DefaultDictionary.Add("dockwindowIndex", "Index");
      // dockwindow* and dockContainerItem* keys come in pairs with identical text. Overriding only
      // one key of a pair leaves the other at its default.
      DefaultDictionary.Add("dockContainerItemIndex", "Index");
      DefaultDictionary.Add("dockwindowViewOptions", "View Options");
      DefaultDictionary.Add("dockContainerItemViewOptions", "View Options");
      DefaultDictionary.Add("dockwindowMeasParams", "Measurement Parameters");
      DefaultDictionary.Add("dockContainerItemMeasParams", "Measurement Parameters");

      #endregion

      #region NBM Views

      // Captions for the view tree and ribbon groups follow. The '...Caption' and
      // '...ReportCaption' keys further down hold different texts for the same item in some cases
      // ('Values' vs 'Measured Values') and the same text in others ('Graph' for both).
      DefaultDictionary.Add("TVCDatabaseCaption", "Database");
      DefaultDictionary.Add("TVCDataloggerCaption", "Device Memory");
      DefaultDictionary.Add("TVCMeasCaption", "Measurement");
      DefaultDictionary.Add("TVCExtrasCaption", "Extras");
      DefaultDictionary.Add("TVCConfigCaption", "Configuration");
      DefaultDictionary.Add("ribbonBarDataset", "Dataset");
      DefaultDictionary.Add("buttonItemExportCSV", "Export CSV");
      DefaultDictionary.Add("DatasetsExportedText", "Datasets successfully exported.");
      DefaultDictionary.Add("buttonItemOpenInExcel", "Open in Excel");
      DefaultDictionary.Add("buttonItemDelete", "Delete");
      DefaultDictionary.Add("buttonItemSaveToDB", "Save in Database");
      // Question texts put a '!' line first and the question on a second line via '\n'; the break
      // is stored in the value.
      DefaultDictionary.Add("SelectedDSsQuestion", "Selected Datasets!\nDo you really want to exit the task?");
      DefaultDictionary.Add("DeselectDSQuestion", "Dataset with added comment / address / image!\nDeselect anyway?");
      DefaultDictionary.Add("CorruptDatasetsText", "There are corrupt datasets in the device memory.");
      DefaultDictionary.Add("PrintReportPaperSize", "Check printer settings\nOnly A4 or US Letter are supported.");
      DefaultDictionary.Add("ribbonBarSnapshot", "Main Window");
      DefaultDictionary.Add("buttonItemCopyScreen", "Copy to Clipboard");
      DefaultDictionary.Add("buttonItemPrintScreen", "Print");
      DefaultDictionary.Add("ribbonBarCommunication", "Communication");
      DefaultDictionary.Add("buttonItemConnect", "Connect");
      DefaultDictionary.Add("buttonItemDisconnect", "Disconnect");
      DefaultDictionary.Add("ribbonBarSet", "Settings");
      DefaultDictionary.Add("labelItemLang", "Language");
      DefaultDictionary.Add("buttonItemPreferences", "Preferences");
      DefaultDictionary.Add("ChangeLngAfterRestart", "Selected language available after program restart.");
      DefaultDictionary.Add("ribbonBarClock", "Clock");
      DefaultDictionary.Add("buttonItemClock", "Set Clock");
      DefaultDictionary.Add("ribbonBarTransfer", "Device Data");
      DefaultDictionary.Add("buttonItemReadFromDevice", "Read");
      DefaultDictionary.Add("buttonItemSendToDevice", "Overwrite");
      DefaultDictionary.Add("buttonItemSave", "Save File");
      DefaultDictionary.Add("buttonItemOpen", "Open File");
      DefaultDictionary.Add("ribbonBarUpdate", "Update");
      DefaultDictionary.Add("buttonItemNBMInternet", "Check for Updates");
      DefaultDictionary.Add("buttonItemFWUpdate", "Firmware Update");
      DefaultDictionary.Add("buttonItemUnlockOptions", "Enable Options");
      DefaultDictionary.Add("buttonItemBmpDownload", "Copy Device Display");
      DefaultDictionary.Add("buttonItemInfo", "Info");
      DefaultDictionary.Add("ribbonBarReport", "Report");
      DefaultDictionary.Add("buttonItemPrintPreviewReport", "Print Preview");
      DefaultDictionary.Add("buttonItemPrintReport", "Print Report");
      DefaultDictionary.Add("TVValuesCaption", "Values");
      DefaultDictionary.Add("TVValuesReportCaption", "Measured Values");
      DefaultDictionary.Add("TVGeneralCaption", "General");
      DefaultDictionary.Add("TVGeneralReportCaption", "Parameters");
      DefaultDictionary.Add("TVInfoCaption", "Info");
      DefaultDictionary.Add("TVInfoReportCaption", "Instrument / Site");
      DefaultDictionary.Add("TVPicturesReportCaption", "Images");
      DefaultDictionary.Add("TVChartCaption", "Graph");
      DefaultDictionary.Add("TVChartReportCaption", "Graph");
      DefaultDictionary.Add("TVSetupsCaption", "Setups");
      DefaultDictionary.Add("TVDeviceInfoCaption", "Device Info");
      DefaultDictionary.Add("TVSafetyStandardsCaption", "Safety Standards");
      DefaultDictionary.Add("TVUserStandardsCaption", "User Standards");
      DefaultDictionary.Add("TVProbeInfoCaption", "Probe Info");

      #endregion

      #region Dataset

      // Column headers
      DefaultDictionary.Add("ColumnDSValuesTypeOfResult", "Field Type");
      // Column header texts for the dataset values table. ColumnDSValuesTypeOfResult shows 'Field
      // Type', so the key and the displayed wording differ.
      DefaultDictionary.Add("ColumnDSValuesDateTime", "Date/Time");
      DefaultDictionary.Add("ColumnDSValuesLatitude", "Latitude");
      DefaultDictionary.Add("ColumnDSValuesLongitude", "Longitude");
      DefaultDictionary.Add("ColumnDSValuesAltitude", "Altitude");

      // Modes
      DefaultDictionary.Add("labelDSValuesSpatialAvg1", "Spatial Avg:");
      // The three spatial-average labels share the 'Spatial Avg:' prefix. The first one ends at
      // the colon, while the other two carry their mode text after it.
      DefaultDictionary.Add("labelDSValuesSpatialAvg2", "Spatial Avg: All Positions Averaged");
      DefaultDictionary.Add("labelDSValuesSpatialAvg3", "Spatial Avg: Single Positions");
      // Four numbered tokens. With $01$..$04$ replaced by 1, 30, 0 and 10 the text reads: History:
      // Period 1h 30' 0'', Interval 10s. The single and doubled apostrophes are literal characters
      // between the tokens.
      DefaultDictionary.Add("labelDSValuesHST", "History: Period $01$h $02$' $03$'', Interval $04$s");
      // Five tokens: the start time takes $01$, which pushes period hours, minutes, seconds and
      // interval to $02$..$05$. The token numbers therefore differ from the history label even
      // where the wording matches.
      DefaultDictionary.Add("labelDSValuesTimer", "Timer: Start Time $01$, Period $02$h $03$' $04$'', Interval $05$s");
      // The value ends with a space after 'Threshold'. Nothing follows it in the stored text, so
      // whatever goes after it is added outside this class.
      DefaultDictionary.Add("labelDSValuesCond1", "Condition: Threshold ");
      DefaultDictionary.Add("labelDSValuesCond2", "F = First Event, L = Last Event");


      // Chart
      DefaultDictionary.Add("labelDSGraphMarker", "Marker:");
      DefaultDictionary.Add("labelDSGraphLimit", "Limit:");
      // $01$ sits before '/ Division' and $02$..$04$ follow 'Period: ' separated by colons, so 2,
      // 0, 5 and 0 would give '2s / Division' and 'Period: 0:5:0' on the next line.
      DefaultDictionary.Add("labelDSGraphScaling", "$01$s / Division\nPeriod: $02$:$03$:$04$");
      // The value itself starts with a newline character, so it begins on a fresh line wherever it
      // is displayed. The same holds for the history variant below.
      DefaultDictionary.Add("labelDSGraphTimer1", "\nTimer Logging\nInterval: $01$s");
      DefaultDictionary.Add("labelDSGraphHistory1", "\nHistory\nInterval: $01$s");

      // Info
      DefaultDictionary.Add("labelDSInfoComment", "Comment");
      DefaultDictionary.Add("labelDSInfoLocation", "Site");
      DefaultDictionary.Add("labelDSInfoNoImage", "No Image");
      DefaultDictionary.Add("labelDSInfoWebbrowser", "Webbrowser");
      DefaultDictionary.Add("labelInfoCopyRight", "Image files are often copyrighted. Please make sure to\nnot violate any copyright laws when using images.");
      DefaultDictionary.Add("buttonItemImageAddClipboard", "From Clipboard");
      DefaultDictionary.Add("buttonItemImageAddFile", "From File");
      DefaultDictionary.Add("DeleteImageQuestion", "Delete Image! Are you sure?");
      // The value has two parts separated by '|': a display name, then a URL template. The
      // template uses the named tokens $latdec$ and $lngdec$ instead of numbered ones. The URL
      // contains '&' but no further '|', so splitting on '|' yields exactly two parts.
      DefaultDictionary.Add("MapService01", "Mapquest|http://www.mapquest.com/maps/map.adp?formtype=latlong&latlongtype=decimal&latitude=$latdec$&longitude=$lngdec$&zoom=15");
      // Same name|template layout with the same two tokens. The table holds MapService01 and
      // MapService02 and no further MapService key.
      DefaultDictionary.Add("MapService02", "Google Maps|http://maps.google.com/maps?q=$latdec$+$lngdec$&z=15");

      // General
      DefaultDictionary.Add("labelDSGeneralPara", "Parameters:");

      #endregion

      #region Device Info

      // labelDevInfo* and labelProbeInfo* keys repeat several texts ('Query Result:', 'Model',
      // 'S/N', the calibration dates) under separate prefixes, so each set can be overridden
      // without touching the other.
      DefaultDictionary.Add("labelDevInfoReadOut", "Query Result:");
      DefaultDictionary.Add("labelDevInfoModel", "Model");
      DefaultDictionary.Add("labelDevInfoSN", "S/N");
      DefaultDictionary.Add("labelDevInfoFWVersion", "Firmware Version");
      DefaultDictionary.Add("labelDevInfoFWUpdaterVersion", "Firmware Updater Version");
      DefaultDictionary.Add("labelDevInfoCalDate", "Calibration Date");
      DefaultDictionary.Add("labelDevInfoCalDueDate", "Calibration Due Date");
      DefaultDictionary.Add("labelDevInfoOption", "Option");
      // Probe frequency limits come in an A and a B pair, each with lower and upper bound, giving
      // four separate keys with parallel wording.
      DefaultDictionary.Add("labelProbeInfoReadOut", "Query Result:");
      DefaultDictionary.Add("labelProbeInfoModel", "Model");
      DefaultDictionary.Add("labelProbeInfoSN", "S/N");
      DefaultDictionary.Add("labelProbeInfoCalDate", "Calibration Date");
      DefaultDictionary.Add("labelProbeInfoCalDueDate", "Calibration Due Date");
      DefaultDictionary.Add("labelProbeInfoFieldType", "Type of Field");
      DefaultDictionary.Add("labelProbeInfoLowerFreqLimitA", "Lower Frequency Limit A");
      DefaultDictionary.Add("labelProbeInfoUpperFreqLimitA", "Upper Frequency Limit A");
      DefaultDictionary.Add("labelProbeInfoLowerFreqLimitB", "Lower Frequency Limit B");
      DefaultDictionary.Add("labelProbeInfoUpperFreqLimitB", "Upper Frequency Limit B");
      DefaultDictionary.Add("labelProbeInfoShaping", "Shaping");
      DefaultDictionary.Add("labelProbeInfoStandard", "Standard");
      DefaultDictionary.Add("labelProbeInfoLowerFieldLimit", "Lower Field Strength Limit");
      DefaultDictionary.Add("labelProbeInfoUpperFieldLimit", "Upper Field Strength Limit");
      DefaultDictionary.Add("buttonProbeInfoCorrFactors", "Correction Factors");

      #endregion

      #region Setups

      DefaultDictionary.Add("SFDSetups", "Store Setups");
      // Setup files use the .nbc pattern in the same description|pattern layout as the database
      // filters. The open variant below adds an all-files pair.
      DefaultDictionary.Add("SFDSetupsFilter", "Setup Files (*.nbc)|*.nbc");
      DefaultDictionary.Add("OFDSetups", "Open Setups");
      DefaultDictionary.Add("OFDSetupsFilter", "Setup Files (*.nbc)|*.nbc|All Files (*.*)|*.*");
      DefaultDictionary.Add("labelReadOutSetups", "Query Result:");
      DefaultDictionary.Add("SetupsSentText", "All setups have been overwritten successfully.");

      #endregion

      #region Standards

      DefaultDictionary.Add("labelStandards", "Standards:");
      DefaultDictionary.Add("labelUserStndDevice", "User Standard - Device:");
      // E-field and H-field standard labels and column headers form two parallel key sets that
      // differ only by the E/H letter. Their texts match apart from the field name.
      DefaultDictionary.Add("labelStndsEField01", "E-Field");
      DefaultDictionary.Add("labelStndsEField02", "E-Field Stop Frequency: ");
      DefaultDictionary.Add("ColumnStndsEFreq", "Start Frequency");
      DefaultDictionary.Add("ColumnStndsEValue", "Value");
      DefaultDictionary.Add("ColumnStndsESteep", "Steepness");

      DefaultDictionary.Add("labelStndsHField01", "H-Field");
      DefaultDictionary.Add("labelStndsHField02", "H-Field Stop Frequency: ");
      DefaultDictionary.Add("ColumnStndsHFreq", "Start Frequency");
      DefaultDictionary.Add("ColumnStndsHValue", "Value");
      DefaultDictionary.Add("ColumnStndsHSteep", "Steepness");

      DefaultDictionary.Add("buttonAddStnd", "Add");
      DefaultDictionary.Add("buttonEditStnd", "Edit");
      DefaultDictionary.Add("buttonDeleteStnd", "Delete");
      DefaultDictionary.Add("buttonStndGraph", "Display Graph");
      DefaultDictionary.Add("buttonCopyUserStndDevice", "Add to User Standards");
      DefaultDictionary.Add("DelSegmentsQuestion", "Are you sure to delete the selected segments?");
      DefaultDictionary.Add("DelStandardsQuestion", "Are you sure to delete the selected standards?");
      DefaultDictionary.Add("StndsNotSavedQuestion", "Not yet saved!\nExit view anyway?");
      DefaultDictionary.Add("SafetyStndsSentText", "All safety standards have been overwritten successfully.");

      #endregion

      #region Dataset Index

      // Column headers of the dataset index grid; each column text is a separate key.
      DefaultDictionary.Add("ColumnIndexSel", "Sel");
      DefaultDictionary.Add("ColumnIndexIndex", "Index");
      DefaultDictionary.Add("ColumnIndexSub", "Sub");
      DefaultDictionary.Add("ColumnIndexInfo", "Info");
      DefaultDictionary.Add("ColumnIndexMode", "Mode");
      DefaultDictionary.Add("ColumnIndexDateTime", "Date/Time");
      DefaultDictionary.Add("ColumnIndexSN", "S/N");
      DefaultDictionary.Add("ColumnIndexComment", "Comment");

      // The A1..A5 suffixes with DB and DL form two parallel five-label sets. Both use the same
      // slot numbering, but the DB set holds file-oriented texts and the DL set device-oriented
      // ones, with 'Free Memory' in slot 4 of both.
      DefaultDictionary.Add("labelIndexInfoA1DB", "Filename");
      DefaultDictionary.Add("labelIndexInfoA2DB", "Directory");
      DefaultDictionary.Add("labelIndexInfoA3DB", "Size");
      DefaultDictionary.Add("labelIndexInfoA4DB", "Free Memory");
      DefaultDictionary.Add("labelIndexInfoA5DB", "Device Filter");
      DefaultDictionary.Add("labelIndexInfoA1DL", "Model");
      DefaultDictionary.Add("labelIndexInfoA2DL", "S/N");
      DefaultDictionary.Add("labelIndexInfoA3DL", "Calibration Date");
      DefaultDictionary.Add("labelIndexInfoA4DL", "Free Memory");
      DefaultDictionary.Add("labelIndexInfoA5DL", "Index Numbers");

      DefaultDictionary.Add("labelIndexSelectAll", "Select All");
      DefaultDictionary.Add("labelIndexToggle", "Select / Deselect");
      DefaultDictionary.Add("buttonIndexPlay", "Play");
      DefaultDictionary.Add("buttonIndexStop", "Stop");

      #endregion

      #region Evaluation

      // Common
      DefaultDictionary.Add("labelUnitCaption", "Unit");
      // labelUnitCaption and labelUnit both hold 'Unit' under separate keys; labelStndGraphUnit
      // and labelDeviceSetupUnit later repeat the same text again.
      DefaultDictionary.Add("labelUnit", "Unit");
      DefaultDictionary.Add("labelNumberFormat", "Results Format");
      DefaultDictionary.Add("labelGPSData", "GPS Data");
      DefaultDictionary.Add("labelCombiProbeUnit", "Combi Probe Unit (E+H)");
      DefaultDictionary.Add("labelMarkerCaption", "Marker");
      DefaultDictionary.Add("buttonHighestPeak", "Highest Peak");
      DefaultDictionary.Add("labelGraphicalZoomCaption", "Graphical Zoom");
      DefaultDictionary.Add("labelYMin", "Y-Minimum");
      DefaultDictionary.Add("labelYMax", "Y-Maximum");
      DefaultDictionary.Add("labelMinTime", "Minimum Time");
      DefaultDictionary.Add("labelMaxTime", "Maximum Time");
      DefaultDictionary.Add("button100Percent", "100%");

      // Options
      DefaultDictionary.Add("labelEvalCaption", "Evaluation");
      DefaultDictionary.Add("labelResultsDisplay", "Results Display");
      DefaultDictionary.Add("labelStyleCaption", "Style");
      DefaultDictionary.Add("labelLCTrace1", "Line Color Trace 1");
      DefaultDictionary.Add("labelLCTrace2", "Line Color Trace 2");
      DefaultDictionary.Add("labelLCTrace3", "Line Color Trace 3");
      DefaultDictionary.Add("labelLCMarker", "Marker Color");
      DefaultDictionary.Add("labelLCLimit", "Limit Color");
      DefaultDictionary.Add("labelLimitLineCaption", "Limit Line");
      DefaultDictionary.Add("labelLimitValueIndication", "Limit Value Indication");
      // Off, Standard and Preset are three separate keys for the limit indication choices.
      // labelLimitStnd below stores 'Standard' again under its own key.
      DefaultDictionary.Add("LimitValueIndicationOff", "Off");
      DefaultDictionary.Add("LimitValueIndicationStnd", "Standard");
      DefaultDictionary.Add("LimitValueIndicationPreset", "Preset");
      DefaultDictionary.Add("labelLimitPreset", "Limit Preset");
      DefaultDictionary.Add("labelLimitStnd", "Standard");
      DefaultDictionary.Add("labelLimitFreq", "Frequency");

      #endregion

      #region Preferences

      DefaultDictionary.Add("ApplicationSettingsFormTitle", "Preferences");
      DefaultDictionary.Add("tabItemPrefDateTime", "Date / Time");
      DefaultDictionary.Add("tabItemPrefDirectories", "Directories");
      DefaultDictionary.Add("tabItemPrefExport", "Export (CSV)");
      DefaultDictionary.Add("tabItemMisc", "Miscellaneous");
      DefaultDictionary.Add("tabItemGPS", "GPS");
      DefaultDictionary.Add("tabItemReport", "Report");

      DefaultDictionary.Add("labelDateFormat", "Date Format");
      // The radio-button captions show date and time patterns as literal text. Nothing in this
      // class formats dates with them.
      DefaultDictionary.Add("radioButtonDateFormatDDMMYYYY", "DD.MM.YYYY");
      DefaultDictionary.Add("radioButtonDateFormatMMDDYYYY", "MM/DD/YYYY");
      DefaultDictionary.Add("radioButtonDateFormatYYYYMMDD", "YYYY-MM-DD");
      DefaultDictionary.Add("labelTimeFormat", "Time Format");
      DefaultDictionary.Add("radioButton12h", "12 h");
      DefaultDictionary.Add("radioButton24h", "24 h");
      DefaultDictionary.Add("labelSync", "Synchronization");
      DefaultDictionary.Add("checkBoxCheckDeviation", "Check deviation automatically");
      DefaultDictionary.Add("checkBoxConfirmCorr", "Request for confirmation");
      DefaultDictionary.Add("labelPathDatabase", "Database");
      DefaultDictionary.Add("PathDescriptionDatabase", "Choose default folder for databases.");
      DefaultDictionary.Add("labelPathExport", "File Export");
      DefaultDictionary.Add("PathDescriptionExport", "Choose folder for export (e.g. CSV-Export).\nExported files will be saved in this folder.");
      DefaultDictionary.Add("labelPathSetups", "Instrument Setups");
      DefaultDictionary.Add("PathDescriptionSetups", "Choose default folder for instrument setups.");
      DefaultDictionary.Add("labelPathStandards", "User Standards");
      DefaultDictionary.Add("PathDescriptionStandards", "Choose folder for user standards.\nUser standards will be saved in this folder and loaded from there.");

      // Separator choices are captions only; the dictionary stores the word 'Comma' twice, under
      // decimal-separator and column-separator keys.
      DefaultDictionary.Add("labelDecimalSeparator", "Decimal Separator");
      DefaultDictionary.Add("radioButtonDecSepComma", "Comma");
      DefaultDictionary.Add("radioButtonDecSepPoint", "Dot");
      DefaultDictionary.Add("labelColoumSeparator", "Column Separator");
      DefaultDictionary.Add("radioButtonColSepComma", "Comma");
      DefaultDictionary.Add("radioButtonColSepSemicolon", "Semicolon");
      DefaultDictionary.Add("radioButtonColSepTab", "Tabulator");

      DefaultDictionary.Add("labelProgramStart", "Program Start");
      DefaultDictionary.Add("checkBoxStartMeas", "Run Live Measurement automatically");
      DefaultDictionary.Add("labelNextCal", "Calibration Reminder");
      DefaultDictionary.Add("checkBoxWarnCal", "Enable reminder ");
      DefaultDictionary.Add("labelBeforeCal", "Days before due date");
      DefaultDictionary.Add("labelGPSFormat", "GPS Format");
      DefaultDictionary.Add("radioButtonGPSFormatDMS", "DMS");
      // The degree sign, apostrophes and parentheses are ordinary characters in these format
      // captions and are returned unchanged.
      DefaultDictionary.Add("labelGPSFormatDMS", "deg°mm'ss.s''N(S,E,W)");
      DefaultDictionary.Add("radioButtonGPSFormatMinDec", "MinDec");
      DefaultDictionary.Add("labelGPSFormatMinDec", "(-)ddd°mm.mmm");
      DefaultDictionary.Add("radioButtonGPSFormatDegDec", "DegDec");
      DefaultDictionary.Add("labelGPSFormatDegDec", "(-)ddd.ddddd");
      DefaultDictionary.Add("labelGPSAltitude", "GPS Altitude");
      DefaultDictionary.Add("radioButtonGPSAltMeter", "Meter [m]");
      DefaultDictionary.Add("radioButtonGPSAltFeet", "Foot [ft]");
      DefaultDictionary.Add("radioButtonGPSAltYard", "Yard [yd]");

      DefaultDictionary.Add("labelReportElements", "Items to be included");
      // Each checkBoxReport* key holds the caption of one report item; the texts are independent
      // of the dataset header labels that use similar wording.
      DefaultDictionary.Add("checkBoxReportDeviceInfo", "Device Infos");
      DefaultDictionary.Add("checkBoxReportCalDueDate", "Calibration Due Date");
      DefaultDictionary.Add("checkBoxReportLocation", "GPS Coordinates / Location");
      DefaultDictionary.Add("checkBoxReportComment", "Comment");
      DefaultDictionary.Add("checkBoxReportPictures", "Images");
      DefaultDictionary.Add("checkBoxReportTableValues", "Table with Values");
      DefaultDictionary.Add("checkBoxReportGraph", "Graph");
      DefaultDictionary.Add("checkBoxReportParameters", "Measurement Parameters");
      DefaultDictionary.Add("labelPathLogo", "Logo");

      #endregion

      #region Printer Settings

      // Printer status texts cover four named states here; any other state has no key in this
      // table and would fall back to 'XXX' if looked up.
      DefaultDictionary.Add("PrinterSettingsFormTitle", "Printer Setup");
      DefaultDictionary.Add("groupBoxPrinter", "Printer");
      DefaultDictionary.Add("labelPrinterName", "Name:");
      DefaultDictionary.Add("buttonPrinterProperties", "Properties...");
      DefaultDictionary.Add("PrinterStatusUnknown", "Unknown");
      DefaultDictionary.Add("PrinterStatusIdle", "Idle");
      DefaultDictionary.Add("PrinterStatusPrinting", "Printing");
      DefaultDictionary.Add("PrinterStatusWarmingUp", "Warming Up");

      #endregion

      #region enter standard frequency / value

      // Edit and New variants of the segment edit box each have their own caption and button text.
      // The three Wrong*Msg values below follow a 'Field: Invalid Value' pattern.
      DefaultDictionary.Add("StndEditBoxEditCaption", "Edit Value");
      DefaultDictionary.Add("StndEditBoxNewCaption", "Add Value");
      DefaultDictionary.Add("StndEditBoxEditButton", "Edit");
      DefaultDictionary.Add("StndEditBoxNewButton", "Add");
      DefaultDictionary.Add("labelEditSegBoxFreq", "Start Frequency:");
      DefaultDictionary.Add("labelEditSegBoxValue", "Value:");
      DefaultDictionary.Add("labelEditSegBoxSteep", "Steepness:");
      DefaultDictionary.Add("StndEditWrongFreqMsg", "Frequency: Invalid Value");
      DefaultDictionary.Add("StndEditWrongValueMsg", "Value: Invalid Value");
      DefaultDictionary.Add("StndEditWrongSteepMsg", "Steepness: Invalid Value");

      DefaultDictionary.Add("EditValueBoxCaption", "Edit Value");
      DefaultDictionary.Add("labelEditValueBox", "Value:");
      // A complete sentence without placeholders, unlike the templated values; it is returned as
      // stored.
      DefaultDictionary.Add("EditValueWrongValueMsg", "The string entry can not be converted to a decimal value!");
      DefaultDictionary.Add("EditDateBoxCaption", "Edit Date");
      DefaultDictionary.Add("EditTimeBoxCaption", "Edit Time");
      DefaultDictionary.Add("labelEditTimeBox", "Time (hh:mm:ss):");

      #endregion

      #region Wizard

      // General
      DefaultDictionary.Add("buttonWizardBack", "< Back");
      // The angle brackets in '< Back' and 'Next >' are literal characters of the button texts.
      DefaultDictionary.Add("buttonWizardNext", "Next >");
      DefaultDictionary.Add("buttonWizardCancel", "Cancel");

      // Device Filter
      DefaultDictionary.Add("WizardDeviceFilterCaption", "Device Filter");
      DefaultDictionary.Add("WSDeviceFilterHeader1", "Select Device");
      // The value is the empty string. The key still exists, so GetDictionaryEntry returns an
      // empty string rather than the 'XXX' fallback, and ContainsKey reports true.
      DefaultDictionary.Add("WSDeviceFilterHeader2", "");
      DefaultDictionary.Add("labelWSDFAvailableDevices", "Available Devices:");
      DefaultDictionary.Add("buttonWSDFApply", "Apply");

      // Delete Datasets
      DefaultDictionary.Add("WizardDelDatasetsCaption", "Delete Datasets");
      DefaultDictionary.Add("WSDelDatasetsOrArchiveHeader1", "Select What to Delete");
      DefaultDictionary.Add("WSDelDatasetsOrArchiveHeader2", "Choose either to delete the selected datasets or the entire database.");
      DefaultDictionary.Add("radioButtonWSDelDatasets", "Selected Datasets");
      DefaultDictionary.Add("radioButtonWSDelArchive", "Entire Database");
      DefaultDictionary.Add("buttonWSDelDatasets", "Delete");

      // New Standard
      DefaultDictionary.Add("WizardNewStandardCaption", "Add Standard");
      DefaultDictionary.Add("WizardEditStandardCaption", "Edit Standard");
      DefaultDictionary.Add("WSNewStndModeHeader1", "Mode");
      DefaultDictionary.Add("WSNewStndModeHeader2", "Select Mode");
      DefaultDictionary.Add("radioButtonWSStndBased", "Create a new Standard based on an existing one");
      DefaultDictionary.Add("radioButtonWSNewStnd", "Create a new Standard (empty)");
      DefaultDictionary.Add("WSNewStndSelectStndHeader1", "Select Standard");
      DefaultDictionary.Add("WSNewStndSelectStndHeader2", "Select a Standard to be used as a default for the new Standard.");
      DefaultDictionary.Add("labelWSNewStndAvailable", "Available Standards:");
      DefaultDictionary.Add("WSNewStndEditHeader1", "Name and Start Frequency");
      DefaultDictionary.Add("WSNewStndEditHeader2", "Enter the name and start frequency of the standard.");
      DefaultDictionary.Add("labelWSNewStndName", "Name:");
      DefaultDictionary.Add("labelWSNewStndEFieldFreq", "E-Field Stop Frequency:");
      DefaultDictionary.Add("labelWSNewStndHFieldFreq", "H-Field Stop Frequency:");
      DefaultDictionary.Add("buttonWSNewStnd", "Add");
      DefaultDictionary.Add("buttonWSEditStnd", "Edit");
      DefaultDictionary.Add("WSNewStndWrongFreqMsg", "Frequency: Invalid Value");
      // Wizard messages reuse the 'Frequency: Invalid Value' wording already stored under
      // StndEditWrongFreqMsg, but under their own key.
      DefaultDictionary.Add("WSNewStndWrongStopFreqMsg", "Attention: Stop Frequency is lower than Start Frequency.");

      // Options
      DefaultDictionary.Add("WizardActivateOptionsCaption", "Activate Options");
      DefaultDictionary.Add("labelWSAOAvailableOptions", "Available Options:");
      DefaultDictionary.Add("buttonWSAOActivate", "Activate");
      DefaultDictionary.Add("buttonWSAODeactivate", "Deactivate");
      DefaultDictionary.Add("labelWSAOOptionCode", "Option Code:");
      DefaultDictionary.Add("WSAODeactivateQuestion", "Are you sure that you want to deactivate the selected option?");

      // ZIP Import
      DefaultDictionary.Add("WizardZipImportTitle", "Import from ZIP File");
      DefaultDictionary.Add("WSZipImportSelectFileHeader1", "ZIP File Selection");
      DefaultDictionary.Add("WSZipImportSelectFileHeader2", "Select the ZIP file to import from.");
      DefaultDictionary.Add("labelWSZipImportFile", "File Name:");
      // Single description|pattern pair for ZIP files; the export wizard stores an identical
      // filter under WSZipExportFilter.
      DefaultDictionary.Add("WSZipImportFilter", "ZIP Files (*.zip)|*.zip");
      DefaultDictionary.Add("ZipArchiveUnexpectedError", "An unexpected error occured while opening the ZIP file.");
      DefaultDictionary.Add("WSZipImportComplSelHeader1", "Import single dataset or entire database");
      DefaultDictionary.Add("WSZipImportComplSelHeader2", "Select if you want to import specific datasets or all at once.");
      DefaultDictionary.Add("radioButtonWSZipImportSelected", "Selected Datasets");
      DefaultDictionary.Add("radioButtonWSZipImportComplete", "Entire Database");
      DefaultDictionary.Add("WSZipImportDSSelectionHeader1", "Dataset Selection");
      DefaultDictionary.Add("WSZipImportDSSelectionHeader2", "Select the datasets you want to import.");
      DefaultDictionary.Add("labelWSZipImportAvailableDSs", "Available datasets:");
      DefaultDictionary.Add("WSZipImportProgressHeader1", "Import of Datasets");
      DefaultDictionary.Add("buttonWSZipImportFinish", "Finish");

      // ZIP Export
      DefaultDictionary.Add("WizardZipExportTitle", "Export to ZIP File");
      DefaultDictionary.Add("WSZipExportSelectFileHeader1", "ZIP File Selection");
      DefaultDictionary.Add("WSZipExportSelectFileHeader2", "Select the ZIP file to export to.");
      DefaultDictionary.Add("WSZipExportFilter", "ZIP Files (*.zip)|*.zip");
      DefaultDictionary.Add("labelWSZipExportFile", "File Name:");
      DefaultDictionary.Add("WSZipExportComplSelHeader1", "Export single datasets or entire database");
      DefaultDictionary.Add("WSZipExportComplSelHeader2", "Select if you want to export specific datasets or all at once.");
      DefaultDictionary.Add("radioButtonWSZipExportDatasets", "Selected Datasets");
      DefaultDictionary.Add("radioButtonWSZipExportArchive", "Entire Database");
      // The key is spelled 'Progess', unlike WSZipImportProgressHeader1 in the import block.
      // Lookups must use this exact spelling.
      DefaultDictionary.Add("WSZipExportProgessHeader1", "Export of Datasets");
      DefaultDictionary.Add("WSZipExportCreateTempDB", "Create temporary database ...");
      DefaultDictionary.Add("WSZipExportCreateZip", "Create ZIP File ...");
      DefaultDictionary.Add("labelWSZipExportFinished", "Datasets successfully exported.");
      DefaultDictionary.Add("buttonWSZipExportFinish", "Finish");

      // CSV Export
      DefaultDictionary.Add("labelMsgsNoSupport", "The device does not support this function.");
      DefaultDictionary.Add("labelCSVFileContents", "File Contents");
      DefaultDictionary.Add("radioButtonCSVSeparateFile", "Export each dataset to a separate file");
      DefaultDictionary.Add("radioButtonCSVOneFile", "Export datasets to one single file");

      // Report
      DefaultDictionary.Add("buttonReportItemUp", "Arranges items in a desired order.");
      // The up and down buttons share one explanatory text stored under two keys.
      DefaultDictionary.Add("buttonReportItemDown", "Arranges items in a desired order.");
      DefaultDictionary.Add("PathDescripitionReportLogo", "Select the bitmap file with your logo.\nThe logo appears in the header of test reports.");
      DefaultDictionary.Add("DescriptionReportDefaultLogo", "Jalvanor logo shall be used in page headers of reports.");

      // Site
      DefaultDictionary.Add("labelGPSSiteData", "GPS Site Data");
      DefaultDictionary.Add("checkBoxSiteAutoFill", "Auto Fill Site Data");
      DefaultDictionary.Add("labelSiteAutoFillRadius", "Search Radius");
      DefaultDictionary.Add("PathDescriptionSitesFile", "Choose a file that contains coordinates and descriptions of sites.\nThese informations will be used to auto fill site data.");

      #endregion

      #region Firmware update

      // General
      DefaultDictionary.Add("WizardFirmwareUpdateCaption", "Firmware Update");
      DefaultDictionary.Add("WSFWUpdateInitialWordsHeader1", "Attention!");
      DefaultDictionary.Add("WSFWUpdateInitialWordsHeader2", "Please read the following information carefully.");
      // '\n\n' sequences split the message into paragraphs. '<Cancel>' and '<Next>' are literal
      // text and do not follow overrides of buttonWizardCancel or buttonWizardNext.
      DefaultDictionary.Add("labelWSFWUpdateInitialWords01", "You are going to update the NBM instrument firmware.\nIt is strongly recommended to download all measurement results and setups from the NBM\nto your PC before you continue.\n\nTo download the measurement results now, press <Cancel> to exit.\n\nThe instrument is designed to keep results and configuration data even when updated.\nHowever Jalvanor can not guarantee that your measurement results will still be available after update.\n\nPress <Next> to continue with the update. The update process takes approx. 5 minutes. ");
      DefaultDictionary.Add("WSFWUpdateSelectFileHeader1", "File Selection");
      DefaultDictionary.Add("WSFWUpdateSelectFileHeader2", "Please select the current firmware file.");
      // Firmware files use the .nfw pattern, one description|pattern pair with no all-files
      // option.
      DefaultDictionary.Add("WSFWUpdateFilter", "Update Files (*.nfw)|*.nfw");
      DefaultDictionary.Add("labelWSFWUpdateFile", "File Name:");
      DefaultDictionary.Add("WrongPacketChecksumText", "Checksum Error.\nUpdate file is corrupt.");
      DefaultDictionary.Add("WrongTSVersionText", "A newer version of NBM-TS is required.\nPlease install the latest version.");
      DefaultDictionary.Add("WSFWUpdateReadmeHeader1", "Readme");
      DefaultDictionary.Add("WSFWUpdateReadmeHeader2", "Important Information!");
      DefaultDictionary.Add("checkBoxFWUpdateReadme", "I've read the information above");
      DefaultDictionary.Add("WSFWUpdateFirmwareHeader1", "Firmware update");
      DefaultDictionary.Add("WSFWUpdateFirmwareHeader2", "The process takes approx. 5 minutes. Please be patient ...");
      DefaultDictionary.Add("WSFWUpdateBootloader", "Bootloader Update ...");
      DefaultDictionary.Add("WSFWUpdateErasing", "Erasing Flash Memory ...");
      DefaultDictionary.Add("WSFWUpdateProgramming", "Programming Flash Memory ...");
      DefaultDictionary.Add("labelWSFWUpdateSuccess", "Update successfully finished!");
      DefaultDictionary.Add("labelWSFWUpdateError", "Error - Update aborted!");
      DefaultDictionary.Add("buttonWSFWUpdateFinish", "Finish");

      // BMP Download
      DefaultDictionary.Add("WizardBmpDownloadCaption", "Download Screen Dump");
      DefaultDictionary.Add("WSBmpDownloadGetBmpHeader1", "Screen Dump");
      DefaultDictionary.Add("WSBmpDownloadGetBmpHeader2", "Download and store a device screen dump.");
      DefaultDictionary.Add("buttonWSBmpDownloadGet", "Refresh");
      DefaultDictionary.Add("buttonWSBmpDownloadSave", "Save...");
      DefaultDictionary.Add("buttonWSBmpDownloadClose", "Close");

      #endregion

      // $01$ is the only token, so the returned template reads, for example, '3 datasets
      // successfully imported.' once a caller puts 3 in place of the token.
      DefaultDictionary.Add("XDatasetsImported", "$01$ datasets successfully imported.");
      DefaultDictionary.Add("XDatasetsAlreadyExist", "$01$ already existing datasets were not imported.");
      // The remaining entries sit outside any #region. Regions only fold text in the editor and
      // have no effect on which keys are added or on their order.
      DefaultDictionary.Add(teNBM.ModeContinuous.ToString(), "Continuous");
      DefaultDictionary.Add(teNBM.ModeDiscrete.ToString(), "Discrete");
      DefaultDictionary.Add(teNBM.ModePermanent.ToString(), "Permanent");
      DefaultDictionary.Add(teNBM.AMOUNT.ToString(), "Amount");
      DefaultDictionary.Add(teNBM.NORMAL.ToString(), "Normal");
      DefaultDictionary.Add(teNBM.SHAPED.ToString(), "Shaped");
      DefaultDictionary.Add(teNBM.MeasPostAvg.ToString(), "Post-Average");
      DefaultDictionary.Add("labelPostAvgTime", "Post-Average Time");
      DefaultDictionary.Add("ribbonBarInfo", "Info");
      DefaultDictionary.Add("buttonItemOpenInWord", "Open in Word");
      DefaultDictionary.Add("SafetyStndsDeleteAllError", "An error occured while deleting existing safety standards.");
      DefaultDictionary.Add("SafetyStndsAddError", "An error occurred while sending the safety standards.");
      DefaultDictionary.Add("WSZipExportCreateZipError", "An unexpected error occured while creating the ZIP file.");

      // Printer Test Report
      DefaultDictionary.Add("PrintReportError", "An Error occured while printing the report.\nPlease check your printer.");

      DefaultDictionary.Add("labelColorCondIn", "Condition Color 'IN'");
      DefaultDictionary.Add("labelColorCondOut", "Condition Color 'Out'");
      // Two tokens split across two lines: $01$ for the upper and $02$ for the lower threshold,
      // separated by the stored newline.
      DefaultDictionary.Add("labelDSValuesCond1_1", "Condition: Upper Threshold $01$\nLower Threshold $02$");
      DefaultDictionary.Add("labelDSGraphCond1", "\nConditional Logging\nThreshold ");
      DefaultDictionary.Add("labelDSGraphCond1_1", "Conditional Logging\nUpper Threshold $01$\nLower Threshold $02$");
      DefaultDictionary.Add("labelDSZoomed", "Zoomed");

      // $01$ goes before a single apostrophe and $02$ before a doubled one, matching the minute
      // and second marks in the history labels.
      DefaultDictionary.Add("labelDSPostAvg", "Averaging Time: $01$' $02$''");

      DefaultDictionary.Add("buttonDSInfoLearnSite", "Learn");
      DefaultDictionary.Add("buttonEditSitesList", "Edit List...");

      DefaultDictionary.Add("labelStndGraphUnit", "Unit");
      DefaultDictionary.Add("labelStndGraphFreq", "Frequency");
      DefaultDictionary.Add("labelStndGraphLimit", "Exposure Limit");

      DefaultDictionary.Add("WizardEditSitesTitle", "Sites");
      DefaultDictionary.Add("WSEditSitesHeader1", "Edit Sites");
      DefaultDictionary.Add("WSEditSitesHeader2", "Edit or delete site data.");

      DefaultDictionary.Add("SetupNotForDeviceText", "Setup(s) of connected meter can't be overwritten.\nThe current setup is dedicated to another device type.");

      DefaultDictionary.Add("labelDeviceSetupAvgTime", "Averaging Time");
      DefaultDictionary.Add("labelDeviceSetupUnit", "Unit");
      DefaultDictionary.Add("labelDeviceSetupAlarmFct", "Alarm Function");
      DefaultDictionary.Add("labelDeviceSetupAlarmN", "Alarm Limit Flat Probe");
      DefaultDictionary.Add("labelDeviceSetupAlarmS", "Alarm Limit Shaped Probe");
      DefaultDictionary.Add("labelDeviceSetupBacklight", "LCD Backlight");
      DefaultDictionary.Add("labelDeviceSetupAutoPower", "Auto Power-Off");
      DefaultDictionary.Add("labelDeviceSetupAutoZero", "Auto-Zero Interval");
      DefaultDictionary.Add("labelDeviceSetupSpatialMode", "Spatial AVG Mode");

      DefaultDictionary.Add("EditFrequencyBoxCaption", "Edit Frequency");
      DefaultDictionary.Add("labelEditFrequencyBox", "Frequency:");
      DefaultDictionary.Add("EditDurationBoxCaption", "Edit Duration");
      DefaultDictionary.Add("labelEditDurationBox", "Duration (hh:mm:ss):");

      // Two tokens in 'X of Y' order: 4 and 10 give '4 of 10 subdatasets exported'. The
      // device-memory message below uses the same order.
      DefaultDictionary.Add("labelWordExcelSubsExported", "$01$ of $02$ subdatasets exported");
      DefaultDictionary.Add("labelDeviceMemoryDSsImported", "$01$ of $02$ datasets imported");

      DefaultDictionary.Add("WSFWSwitchToUpdaterHeader1", "Switch on Device");
      DefaultDictionary.Add("WSFWSwitchToUpdaterHeader2", "Please press the On/Off key until update of firmware begins.");
      DefaultDictionary.Add("WrongPacketDeviceType", "Wrong device type.\nFirmware of the connected device\ncan't be updated with this update file.");
      DefaultDictionary.Add("FWUpdateBatteryLowText", "Firmware Update can't be performed.\nBattery is too low. Please connect power supply.");
      DefaultDictionary.Add("FWUpdateNoPowerSupply", "Firmware Update can't be performed.\nPower supply is not connected.\nPlease connect power supply.");
      // Multi-line message with three '\n' breaks; its last line matches the closing sentence of
      // the communication errors at the top.
      DefaultDictionary.Add("ResponseQueueOverflowMsg", "Your system operated at full capacity over a longer time.\nResponses from device could not be processed any more.\nUnable to maintain connection.");
      DefaultDictionary.Add("checkBoxWSBmpDownloadCyclic", "Refresh cyclically");

      DefaultDictionary.Add("buttonItemHelp", "Help");

      // Continues filling the same DefaultDictionary instance, so it has to run after the
      // allocation at the top of this method. Its keys share the uniqueness rule with the
      // surrounding Adds: a collision in either direction throws from whichever Add runs second.
      CreateDefaultDictionary1();
      // These EHP result keys are added after the helper returns, using the same ToString()-based
      // keys as the earlier teNBM entries.
      DefaultDictionary.Add(teNBM.ResultEHPSpectrum.ToString(), "EHP_Spectrum");
      DefaultDictionary.Add(teNBM.ResultEHPStandard.ToString(), "EHP_Standard");
      DefaultDictionary.Add(teNBM.ResultEHPXYZ.ToString(), "EHP_XYZ");
      DefaultDictionary.Add(teNBM.ResultEHPMonitor.ToString(), "EHP_Monitor");
      DefaultDictionary.Add(teNBM.ResultEHPTimer.ToString(), "EHP_Time");

      DefaultDictionary.Add("ColumnDSValuesSpan", "Span");
      DefaultDictionary.Add("ColumnDSValuesWideband", "Wideband");
      DefaultDictionary.Add("ColumnDSValuesHighestPeak", "Highest Peak");
      DefaultDictionary.Add("ColumnDSValuesPeakFrequency", "Peak Frequency");
      DefaultDictionary.Add("label1DSValuesLFS", "Spectrum");
      DefaultDictionary.Add("label1DSValuesLFST", "Standard");
      DefaultDictionary.Add("label2DSValuesAvg", "Averaging Samples");
      // Six tokens. Start time, period hours, minutes, seconds and interval take $01$..$05$ as in
      // the timer label, and $06$ fills the span at the end.
      DefaultDictionary.Add("label1DSValuesLFT", "Timer: Start Time $01$, Period $02$h $03$' $04$'', Interval $05$ s, Span $06$");
      DefaultDictionary.Add("label2DSValuesLFT", "Median");

      DefaultDictionary.Add("EHPModeOnText", "Not possible with EHP-50");

      DefaultDictionary.Add("EditSetupNameBoxCaption", "Edit");
      DefaultDictionary.Add("EditValueWrongCharMsg", "Invalid character!");
      DefaultDictionary.Add("EditValueNoCharMsg", "The string length have to be at least one character!");

      DefaultDictionary.Add("WrongNBMVersionText", "A newer firmware version for NBM is required.\nPlease install the latest version.");
      DefaultDictionary.Add(teNBM.MeasPostAvgRMS.ToString(), "Post-Average RMS");
      DefaultDictionary.Add(teNBM.MeasPostAvgMean.ToString(), "Post-Average Mean");
      DefaultDictionary.Add(teNBM.MeasMedian.ToString(), "Actual, Median");
      // Two tokens after a leading newline: $01$ is the interval before the 's' and $02$ follows
      // 'Span: '.
      DefaultDictionary.Add("labelDSGraphLFT", "\nTimer Logging\nInterval: $01$s, Span: $02$");
      // Two tokens with nothing between them. Values '5' and 'x' give '5x / Division', so any
      // spacing between the two parts has to be part of the substituted values.
      DefaultDictionary.Add("labelDSFreqGraphScaling", "$01$$02$ / Division");

      DefaultDictionary.Add("labelMinFreq", "Minimum Frequency");
      DefaultDictionary.Add("labelMaxFreq", "Maximum Frequency");
      DefaultDictionary.Add("buttonNextHighestPeak", "Next Highest");
      DefaultDictionary.Add("buttonNextLowestPeak", "Next Lowest");

      DefaultDictionary.Add("DigitalDisplayTooltypText", "Digital display");
      DefaultDictionary.Add("LiveValueFormTitle", "Digital display");

      DefaultDictionary.Add(teNBM.ResultEHPWPM.ToString(), "EHP_WPM");
      DefaultDictionary.Add(teNBM.ResultEHPWPMHST.ToString(), "EHP_WPM_Hist");
      // The key contains a hyphen; keys are arbitrary strings, so it must be passed exactly as
      // written.
      DefaultDictionary.Add("labelW-Peak", "WPM");
      // The escaped quotes put literal double quotes around $01$ in the stored text. The trailing
      // space after $03$ is part of the value.
      DefaultDictionary.Add("labelDSValuesWPV", "Standard (WPM) \"$01$\" , $02$: $03$ ");
      DefaultDictionary.Add("ColumnDSValuesWeightedPeak", "Weighted Peak");
      DefaultDictionary.Add("ColumnDSValuesNotice", "Notice");
      DefaultDictionary.Add(teNBM.MeasOverdriven.ToString(), "Overdriven");
      // MeasNone maps to the empty string. The key exists, so lookups return "" and not the 'XXX'
      // fallback.
      DefaultDictionary.Add(teNBM.MeasNone.ToString(), "");


      DefaultDictionary.Add(teNBM.Hp01_XYZ.ToString(), "HP01_XYZ");
      DefaultDictionary.Add(teNBM.Hp01_Timer.ToString(), "HP01_Timer");

      // FieldB joins the E, H and S field texts with 'B-Field'. It is the last enum-keyed entry in
      // this method.
      DefaultDictionary.Add(teNBM.FieldB.ToString(), "B-Field");
      DefaultDictionary.Add("labelRange", "Range");
    }

    #endregion

    #region Methods

    /// <summary>
    /// Get a dictionary entry at once.
    /// </summary>
    /// <param name="Key"></param>
    /// <returns></returns>
    public static String GetDictionaryEntry(String Key)
    {
      // VariableDictionary is consulted first, so an entry there always wins over the default.
      // This line sits outside the try: if the field was never assigned, or Key is null, the
      // exception from ContainsKey reaches the caller instead of producing 'XXX'.
      if (VariableDictionary.ContainsKey(Key))
      {
        // The override is returned as is, even when it is an empty string.
        return VariableDictionary[Key];
      }
      // Reached only when VariableDictionary lacks the key. The indexer throws
      // KeyNotFoundException for an unknown key, and a DefaultDictionary that was never created
      // throws as well. The catch below takes both.
      try
      {
        return DefaultDictionary[Key];
      }
      catch
      {
        // Writes one trace line made of the literal prefix '0091', a tab and the requested key.
        // Looking up 'foo' therefore logs '0091' followed by a tab and 'foo'. Flushing right away
        // puts the line in the trace output before the method returns.
        Trace.WriteLine("0091" + "\t" + Key);
        Trace.Flush();
        // The caller gets the marker text 'XXX' rather than an exception. A stored value that
        // happened to be 'XXX' would look the same, so ContainsKey is the way to tell a missing
        // key apart.
        return "XXX";
      }
    }

    /// <summary>
    /// Check if key is in dictionary
    /// </summary>
    public static Boolean ContainsKey(String Key)
    {
      // The || short-circuits, so DefaultDictionary is not touched when VariableDictionary already
      // has the key. Unlike GetDictionaryEntry there is no catch here: a null Key, an unassigned
      // VariableDictionary, or an unassigned DefaultDictionary reached by the second operand
      // throws to the caller. A true result means GetDictionaryEntry will find a stored value for
      // the same key.
      return (VariableDictionary.ContainsKey(Key) || DefaultDictionary.ContainsKey(Key));
    }

    #endregion

    /// <summary>
    /// Adds to whatever instance DefaultDictionary currently holds, so the field must already be
    /// allocated. CreateDefaultDictionary calls it once. Calling it again on a filled dictionary
    /// throws ArgumentException at its first Add, because that key is already present.
    /// </summary>
    private static void CreateDefaultDictionary1()
    {
      // Labels for start, duration, interval and timing settings. The key names do not always
      // match the wording: labelStartTimeOrFreq holds only 'Start Time'.
      DefaultDictionary.Add("labelStartDate", "Start Date");
      DefaultDictionary.Add("labelStartTimeOrFreq", "Start Time");
      DefaultDictionary.Add("labelDuration", "Duration");
      DefaultDictionary.Add("labelInterval", "Interval");
      DefaultDictionary.Add("labelTimeScale", "Time Scale");
      DefaultDictionary.Add("labelDisplay", "Display");
      DefaultDictionary.Add("labelResultType", "Result Type");
      DefaultDictionary.Add("labelAveragingTime", "Averaging Time");
      DefaultDictionary.Add("labelGeneralSettings", "General Settings");
      DefaultDictionary.Add("labelFrequencyCorrection", "Correction Frequency");
      DefaultDictionary.Add("labelFrequency", "Frequency");
      DefaultDictionary.Add("labelAutoZeroInterval", "Auto Zero Interval");
      DefaultDictionary.Add("labelTimerCountdown", "Countdown");
      DefaultDictionary.Add("labelTimerRemaining", "Remaining");
      DefaultDictionary.Add("labelTimerCountdownFixText", "All data stored in the currently open database");
      // Three recording button texts. buttonStop is a separate key from buttonIndexStop, which
      // holds the shorter 'Stop'.
      DefaultDictionary.Add("buttonStartTimeControlled", "Start Time Controlled Recording");
      DefaultDictionary.Add("buttonStartImmediately", "Start Recording Immediately");
      DefaultDictionary.Add("buttonStop", "Stop Recording");
      // Complete message sentences with no tokens or line breaks; each is returned exactly as
      // stored.
      DefaultDictionary.Add("DurationIntervalValueConflictText", "Values for Duration and Interval are not corresponding and will be corrected!");
      DefaultDictionary.Add("DateTimeInPastText", "Date and Time is in the past.");
      DefaultDictionary.Add("NoChangeOfTimerModeText", "Recording is running. Hence, the Timer mode can't be changed.");
      DefaultDictionary.Add("MeasurementRunningText", "Measurement running");
      DefaultDictionary.Add("NoProbeConnectedText", "No Probe connected");
      DefaultDictionary.Add("TimerText", "Timer");
      DefaultDictionary.Add("HistoryText", "History");
      // This key contains a hyphen, and the Tooltyp keys below use that spelling; lookups must
      // match each key exactly, character for character.
      DefaultDictionary.Add("Live-MeasText", "Live Measurement");
      DefaultDictionary.Add("PauseTooltypHoldText", "Hold");
      DefaultDictionary.Add("PauseTooltypLiveText", "Release");
      DefaultDictionary.Add("ResetTooltypText", "Clear");
      DefaultDictionary.Add("ZeroTooltypText", "Zero");
    }
  }
}
