/*
 * Builds the strings a dataset grid shows for every kind of measurement dataset: table captions,
 * column headings, and jagged arrays of formatted cell values with one inner array per row. Most
 * kinds have a plain value overload and an overload with an out SignalStatus array. The out
 * overload fills one Byte array per row, writing SignalOD where a value is above a limit, and then
 * calls a value overload for the strings. Values are converted from the stored unit to the display
 * unit by CSharedObjects, and labels come from CDictionary. Several list-based kinds filter rows
 * through private InsideZoomRange helpers against the header's TempXMin and TempXMax.
 */
using System;
using System.Collections.Generic;
using Jalvanor.Constants.NBM;
using Jalvanor.Datasets.NBM;

namespace Jalvanor.NBM_TS
{
    /// <summary>
    /// Holds no state apart from one constant. Every member is static and reads only its arguments,
    /// CDictionary, CSharedObjects and CApplicationSettings. Nothing is cached between calls. A
    /// status array and a string array from the two overloads line up only while the header's Temp
    /// settings stay unchanged between the calls.
    /// </summary>
    public static class CValuesHelpers
    {
        /// <summary>
        /// Marker written into a SignalStatus cell when the matching displayed value is strictly
        /// above its limit. Cells left at the Byte default of 0 mean no flag. The methods in this
        /// class write only 0 or this value into status arrays.
        /// </summary>
        public const byte SignalOD = 2;

        #region ---------------- N1 Methods ------------

        /// <summary>
        /// Shortcut for the N1 headings without GPS columns, so the result always has two cells.
        /// </summary>
        public static String[] GetColumnCaptionStringsN1(CDatasetHeaderNOR dshNor)
        {
            return GetColumnCaptionStringsN1(dshNor, false);
        }

        /// <summary>
        /// Headings for a single-result dataset. Cell 0 is the fixed type-of-result label, and cell
        /// 1 is the dictionary text keyed by the name of the header's ResultType enum member. With
        /// GPS visible, the latitude, longitude and altitude labels follow in cells 2 to 4. The
        /// length (2 or 5) matches the row width of GetColumnValueStringsN1 when both get the same
        /// flag.
        /// </summary>
        public static String[] GetColumnCaptionStringsN1(CDatasetHeaderNOR dshNor, Boolean GPSDataVisible)
        {
            String[] sCell;
            // Array size is fixed up front from the flag, so every index written below must stay
            // under 2 without GPS and under 5 with GPS.
            if (GPSDataVisible) sCell = new String[5];
            else sCell = new String[2];

            sCell[0] = CDictionary.GetDictionaryEntry("ColumnDSValuesTypeOfResult");
            // ToString on the enum yields the member name, which is then used as the dictionary
            // key. Renaming a teNBM member therefore changes which caption text is found.
            sCell[1] = CDictionary.GetDictionaryEntry(dshNor.ResultType.ToString());

            if (GPSDataVisible)
            {
                sCell[2] = CDictionary.GetDictionaryEntry("ColumnDSValuesLatitude");
                sCell[3] = CDictionary.GetDictionaryEntry("ColumnDSValuesLongitude");
                sCell[4] = CDictionary.GetDictionaryEntry("ColumnDSValuesAltitude");
            }
            return sCell;
        }

        /// <summary>
        /// Shortcut for the N1 values without GPS columns.
        /// </summary>
        public static String[][] GetColumnValueStringsN1(CDatasetHeaderNOR dshNor)
        {
            return GetColumnValueStringsN1(dshNor, false);
        }

        /// <summary>
        /// Fills SignalStatus with one single-byte row per value row of the N1 table: two rows when
        /// IsApplyStandard is set, otherwise one. It then returns the value strings. Only a
        /// non-shaped probe can be flagged. A shaped probe leaves every byte at 0.
        /// </summary>
        public static String[][] GetColumnValueStringsN1(CDatasetHeaderNOR dshNor, out Byte[][] SignalStatus)
        {
            // IsApplyStandard is read once so that the status shape and the flag writes below
            // agree, even if the property were computed on each access.
            Boolean IsApplyStandard = dshNor.IsApplyStandard;
            if (IsApplyStandard)
                SignalStatus = new Byte[][]{new Byte[1],new Byte[1]};
            else
                SignalStatus = new Byte[][] { new Byte[1] };

            // Standard FieldType setting not possible for NOR dataset
            if (!dshNor.IsShapedProbe)             
            {
                // ProbeEmaxA is given in Volt_Pr_Meter and is converted into dshNor.Unit, the unit
                // RssRT is stored in. This lets the comparison below work on one scale without
                // converting the reading.
                Double EmaxA = CSharedObjects.UnitConversion(dshNor.ProbeEmaxA, teNBM.Volt_Pr_Meter, dshNor.Unit);
                // Strictly greater: a reading equal to the converted limit is not flagged. For
                // example, a limit of 20 in Unit with RssRT 20 stays 0, and RssRT 20.01 gives
                // SignalOD.
                if (dshNor.RssRT > EmaxA)
                {
                    SignalStatus[0][0] = SignalOD;
                    // The standard row is also built from RssRT, so it gets the same flag as the
                    // measured row whenever it exists.
                    if (IsApplyStandard) 
                    { 
                        SignalStatus[1][0] = SignalOD;
                    }
                }
            }
            return GetColumnValueStringsN1(dshNor, false);
        }

        /// <summary>
        /// Builds one or two value rows from a single header. Row 0 is the measured RssRT, and row
        /// 1 is added only when IsApplyStandard is set. Both rows have the same width, 2 or 5, so
        /// the grid stays rectangular. Cells in row 1 beyond cell 1 are written only for the GPS
        /// case.
        /// </summary>
        public static String[][] GetColumnValueStringsN1(CDatasetHeaderNOR dshNor, Boolean GPSDataVisible)
        {
            String[][] sCells;
            // A shaped probe stores RssRT as a percentage, so its rows swap roles compared with
            // the scalar branch. Row 0 shows the standard name with the percentage. Row 1 shows
            // the field type with GetFieldStrengthFromPercentString, using the references ErefE
            // and ErefH.
            if (dshNor.IsShapedProbe)  
            {
                Boolean IsApplyStandard = dshNor.IsApplyStandard;
                if (IsApplyStandard)
                {
                    // Both rows are allocated together so that row 1 can be filled inside this
                    // branch and row 0 after it.
                    if (GPSDataVisible) sCells = new String[][] { new String[5], new String[5] };
                    else sCells = new String[][] { new String[2], new String[2] };
                    // Standard FieldType setting not possible for NOR dataset
                    sCells[1][0] = CDictionary.GetDictionaryEntry(dshNor.ProbeFieldType.ToString());
                    // The percentage is formatted directly in TempUnit with TempResultsFormat. No
                    // separate UnitConversion call is made here.
                    sCells[1][1] = CSharedObjects.GetFieldStrengthFromPercentString(dshNor.RssRT, dshNor.ErefE, dshNor.ErefH, dshNor.ProbeFieldType, dshNor.TempUnit, dshNor.TempResultsFormat);
                    if (GPSDataVisible)
                    {
                        // The standard row has no position of its own. Its GPS cells are set to
                        // empty strings so the grid never receives null there.
                        sCells[1][2] = String.Empty;
                        sCells[1][3] = String.Empty;
                        sCells[1][4] = String.Empty;
                    }                }
                else
                {
                    if (GPSDataVisible) sCells = new String[][] { new String[5] };
                    else sCells = new String[][] { new String[2] };
                }
                // Row 0 is written after the IsApplyStandard branch because its array exists in
                // both cases.
                sCells[0][0] = dshNor.StandardName;
                sCells[0][1] = CSharedObjects.PercentValueToString(dshNor.RssRT);
            }
            else
            {
                // Scalar probes show row 0 as the field type with the reading in the display unit.
                // The optional row 1 shows the standard name with RssRT as a percent of that
                // standard.
                Boolean IsApplyStandard = dshNor.IsApplyStandard;
                if (IsApplyStandard)
                {
                    if (GPSDataVisible) sCells = new String[][] { new String[5], new String[5] };
                    else sCells = new String[][] { new String[2], new String[2] };
                    sCells[1][0] = dshNor.StandardName;
                    // GetPercentOfStndString receives the raw RssRT together with its stored Unit,
                    // not the value converted for display.
                    sCells[1][1] = CSharedObjects.GetPercentOfStndString(dshNor.StandardName, dshNor.RssRT, dshNor.ErefE, dshNor.ErefH, dshNor.Unit, dshNor.ProbeFieldType);
                    if (GPSDataVisible)
                    {
                        sCells[1][2] = String.Empty;
                        sCells[1][3] = String.Empty;
                        sCells[1][4] = String.Empty;
                    }
                }
                else
                {
                    if (GPSDataVisible) sCells = new String[][] { new String[5] };
                    else sCells = new String[][] { new String[2] };
                }
                sCells[0][0] = CDictionary.GetDictionaryEntry(dshNor.ProbeFieldType.ToString());
                // RssRT is stored in dshNor.Unit. It is converted to TempUnit, the unit currently
                // chosen for display, before being formatted with TempResultsFormat. UnitValue
                // exists only for this one cell.
                Double UnitValue = CSharedObjects.UnitConversion(dshNor.RssRT, dshNor.Unit, dshNor.TempUnit);
                sCells[0][1] = CSharedObjects.TriadValueToString(UnitValue, dshNor.TempUnit, dshNor.TempResultsFormat, teNBM.Normal);
            }
            if (GPSDataVisible)
            {
                // Position cells come from the header and use the application-wide coordinate
                // format and altitude unit. A change in CApplicationSettings therefore affects
                // every table built afterwards.
                sCells[0][2] = CSharedObjects.LatitudeValueToString(dshNor.GPSLatitude, CApplicationSettings.GPSFormat);
                sCells[0][3] = CSharedObjects.LongitudeValueToString(dshNor.GPSLongitude, CApplicationSettings.GPSFormat);
                sCells[0][4] = CSharedObjects.GPSAltitudeToString(dshNor.GPSAltitude, CApplicationSettings.GPSAltitudeUnit);
            }
            return sCells;
        }
        #endregion ---------------- N1 Methods ------------


        #region ---------------- XYZ Methods ------------

        /// <summary>
        /// Shortcut for XYZ headings without GPS, giving six cells.
        /// </summary>
        public static String[] GetColumnCaptionStringsXYZ(CDatasetHeaderXYZ dshXYZ)
        {
            return GetColumnCaptionStringsXYZ(dshXYZ, false);
        }

        /// <summary>
        /// Headings for a three-axis single reading. They are type-of-result, the result-type
        /// label, then fixed labels for the X, Y, Z and RSS actual values, six cells in all, or
        /// nine with GPS. The four axis labels are literal strings and do not pass through
        /// CDictionary.
        /// </summary>
        public static String[] GetColumnCaptionStringsXYZ(CDatasetHeaderXYZ dshXYZ, Boolean GPSDataVisible)
        {
            String[] sCell;
            if (GPSDataVisible) sCell = new String[9];
            else sCell = new String[6];

            sCell[0] = CDictionary.GetDictionaryEntry("ColumnDSValuesTypeOfResult");
            sCell[1] = CDictionary.GetDictionaryEntry(dshXYZ.ResultType.ToString());
            // These literals are shown as written in every language setting, because the
            // dictionary is not consulted for them.
            sCell[2] = "Actual X";
            sCell[3] = "Actual Y";
            sCell[4] = "Actual Z";
            sCell[5] = "Actual RSS";
            if (GPSDataVisible)
            {

                sCell[6] = CDictionary.GetDictionaryEntry("ColumnDSValuesLatitude");
                sCell[7] = CDictionary.GetDictionaryEntry("ColumnDSValuesLongitude");
                sCell[8] = CDictionary.GetDictionaryEntry("ColumnDSValuesAltitude");
            }
            return sCell;
        }

        /// <summary>
        /// Shortcut for XYZ values without GPS columns.
        /// </summary>
        public static String[][] GetColumnValueStringsXYZ(CDatasetHeaderXYZ dshXYZ)
        {
            return GetColumnValueStringsXYZ(dshXYZ, false);
        }


        /// <summary>
        /// Produces one status row of five bytes, matching numeric value cells 1 to 5: index 0 is
        /// RssRT, then XAct, YAct, ZAct and RssAct. This method has no shaped-probe test, so all
        /// five comparisons run whatever the probe type.
        /// </summary>
        public static String[][] GetColumnValueStringsXYZ(CDatasetHeaderXYZ dshXYZ, out Byte[][] SignalStatus)
        {
            // A single row, because the XYZ value table has no standard row.
            SignalStatus = new Byte[][] { new Byte[5] };

            // Standard FieldType setting not possible for XYZ dataset
            Double EmaxA = CSharedObjects.UnitConversion(dshXYZ.ProbeEmaxA, teNBM.Volt_Pr_Meter, dshXYZ.Unit);
            // All five readings are compared with the same converted limit. For example, with the
            // limit equal to 100 in Unit and only XAct at 120, just SignalStatus[0][1] becomes
            // SignalOD.
            if (dshXYZ.RssRT > EmaxA)
            {
                SignalStatus[0][0] = SignalOD;
            }

            if (dshXYZ.XAct > EmaxA)
            {
                SignalStatus[0][1] = SignalOD;
            }

            if (dshXYZ.YAct > EmaxA)
            {
                SignalStatus[0][2] = SignalOD;
            }

            if (dshXYZ.ZAct > EmaxA)
            {
                SignalStatus[0][3] = SignalOD;
            }

            if (dshXYZ.RssAct > EmaxA)
            {
                SignalStatus[0][4] = SignalOD;
            }
            return GetColumnValueStringsXYZ(dshXYZ, false);
        }

        /// <summary>
        /// Single value row. It holds the field type label, then RssRT, XAct, YAct, ZAct and
        /// RssAct, each converted from Unit to TempUnit and formatted with TempResultsFormat. GPS
        /// cells 6 to 8 follow when requested.
        /// </summary>
        public static String[][] GetColumnValueStringsXYZ(CDatasetHeaderXYZ dshXYZ, Boolean GPSDataVisible)
        {
            String[][] sCells;
            // Width 6 or 9 matches GetColumnCaptionStringsXYZ for the same flag.
            if (GPSDataVisible) sCells = new String[][] { new String[9] };
            else sCells = new String[][] { new String[6] };
            
            // Standard FieldType setting not possible for XYZ dataset
            sCells[0][0] = CDictionary.GetDictionaryEntry(dshXYZ.ProbeFieldType.ToString());
            // The same convert-then-format pair is repeated per axis. UnitValue is reused as
            // scratch and holds no value across cells.
            Double UnitValue = CSharedObjects.UnitConversion(dshXYZ.RssRT, dshXYZ.Unit, dshXYZ.TempUnit);
            sCells[0][1] = CSharedObjects.TriadValueToString(UnitValue, dshXYZ.TempUnit, dshXYZ.TempResultsFormat, teNBM.Normal);
            UnitValue = CSharedObjects.UnitConversion(dshXYZ.XAct, dshXYZ.Unit, dshXYZ.TempUnit);
            sCells[0][2] = CSharedObjects.TriadValueToString(UnitValue, dshXYZ.TempUnit, dshXYZ.TempResultsFormat, teNBM.Normal);
            UnitValue = CSharedObjects.UnitConversion(dshXYZ.YAct, dshXYZ.Unit, dshXYZ.TempUnit);
            sCells[0][3] = CSharedObjects.TriadValueToString(UnitValue, dshXYZ.TempUnit, dshXYZ.TempResultsFormat, teNBM.Normal);
            UnitValue = CSharedObjects.UnitConversion(dshXYZ.ZAct, dshXYZ.Unit, dshXYZ.TempUnit);
            sCells[0][4] = CSharedObjects.TriadValueToString(UnitValue, dshXYZ.TempUnit, dshXYZ.TempResultsFormat, teNBM.Normal);
            UnitValue = CSharedObjects.UnitConversion(dshXYZ.RssAct, dshXYZ.Unit, dshXYZ.TempUnit);
            sCells[0][5] = CSharedObjects.TriadValueToString(UnitValue, dshXYZ.TempUnit, dshXYZ.TempResultsFormat, teNBM.Normal);
            if (GPSDataVisible)
            {
                sCells[0][6] = CSharedObjects.LatitudeValueToString(dshXYZ.GPSLatitude, CApplicationSettings.GPSFormat);
                sCells[0][7] = CSharedObjects.LongitudeValueToString(dshXYZ.GPSLongitude, CApplicationSettings.GPSFormat);
                sCells[0][8] =  CSharedObjects.GPSAltitudeToString(dshXYZ.GPSAltitude, CApplicationSettings.GPSAltitudeUnit);
            }
            return sCells;
        }
        #endregion ---------------- XYZ Methods ------------

        #region ---------------- MON Methods ------------

        /// <summary>
        /// Shortcut for MON headings without GPS.
        /// </summary>
        public static String[] GetColumnCaptionStringsMON()
        {
            return GetColumnCaptionStringsMON(false);
        }

        /// <summary>
        /// Headings for a monitoring reading: type-of-result plus the fixed labels Actual, Maximum,
        /// Average and Minimum. They are independent of any header, so the value side must list the
        /// four statistics in exactly this order.
        /// </summary>
        public static String[] GetColumnCaptionStringsMON(Boolean GPSDataVisible)
        {
            String[] sCells;
            if (GPSDataVisible) sCells = new String[8];
            else sCells = new String[5];

            sCells[0] = CDictionary.GetDictionaryEntry("ColumnDSValuesTypeOfResult");
            sCells[1] = "Actual";
            sCells[2] = "Maximum";
            sCells[3] = "Average";
            sCells[4] = "Minimum";
            if (GPSDataVisible)
            {
                sCells[5] = CDictionary.GetDictionaryEntry("ColumnDSValuesLatitude");
                sCells[6] = CDictionary.GetDictionaryEntry("ColumnDSValuesLongitude");
                sCells[7] = CDictionary.GetDictionaryEntry("ColumnDSValuesAltitude");
            }
            return sCells;
        }

        /// <summary>
        /// Shortcut for MON values without GPS columns.
        /// </summary>
        public static String[][] GetColumnValueStringsMON(CDatasetHeaderMON dshMON)
        {
            return GetColumnValueStringsMON(dshMON, false);
        }


        /// <summary>
        /// The status layout mirrors the MON value rows: one or two rows, the second only with
        /// IsApplyStandard, each with four bytes for actual, maximum, average and minimum. Shaped
        /// probes leave every byte 0. Each statistic is tested on its own, so RssMax can be flagged
        /// while RssAvg stays unflagged.
        /// </summary>
        public static String[][] GetColumnValueStringsMON(CDatasetHeaderMON dshMON, out Byte[][] SignalStatus)
        {
            Boolean IsApplyStandard = dshMON.IsApplyStandard;
            if (IsApplyStandard)
                SignalStatus = new Byte[][] { new Byte[4], new Byte[4] };
            else
                SignalStatus = new Byte[][] { new Byte[4] };

            // Standard FieldType setting not possible for NOR dataset
            if (!dshMON.IsShapedProbe)            
            {
                // The limit is converted once from Volt_Pr_Meter into the stored Unit and reused
                // for all four comparisons.
                Double EmaxA = CSharedObjects.UnitConversion(dshMON.ProbeEmaxA, teNBM.Volt_Pr_Meter, dshMON.Unit);
                // Byte positions 0 to 3 correspond to string cells 1 to 4. The standard row
                // receives a copy of each flag, because its cells derive from the same statistic.
                if (dshMON.RssAct > EmaxA)
                {
                    SignalStatus[0][0] = SignalOD;
                    if (IsApplyStandard) 
                    { 
                        SignalStatus[1][0] = SignalOD;
                    }
                }

                if (dshMON.RssMax > EmaxA)
                {
                    SignalStatus[0][1] = SignalOD;
                    if (IsApplyStandard)
                    {
                        SignalStatus[1][1] = SignalOD;
                    }
                }

                if (dshMON.RssAvg > EmaxA)
                {
                    SignalStatus[0][2] = SignalOD;
                    if (IsApplyStandard)
                    {
                        SignalStatus[1][2] = SignalOD;
                    }
                }

                if (dshMON.RssMin > EmaxA)
                {
                    SignalStatus[0][3] = SignalOD;
                    if (IsApplyStandard)
                    {
                        SignalStatus[1][3] = SignalOD;
                    }
                }
            }
            return GetColumnValueStringsMON(dshMON, false);
        }

        /// <summary>
        /// Same two-layout scheme as the N1 builder, applied to the four statistics RssAct, RssMax,
        /// RssAvg and RssMin in cells 1 to 4. Shaped probes show percentages in row 0 and
        /// GetFieldStrengthFromPercentString results in the optional row 1. Other probes show
        /// converted values in row 0 and percent-of-standard strings in row 1. Row width is 5, or 8
        /// with GPS.
        /// </summary>
        public static String[][] GetColumnValueStringsMON(CDatasetHeaderMON dshMON, Boolean GPSDataVisible)
        {
            String[][] sCells;
            if (dshMON.IsShapedProbe)  
            {
                Boolean IsApplyStandard = dshMON.IsApplyStandard;
                // Both rows are created in one statement so that their widths are identical.
                if (IsApplyStandard)
                {
                    if (GPSDataVisible) sCells = new String[][] { new String[8], new String[8] };
                    else sCells = new String[][] { new String[5], new String[5] };
                    // Standard FieldType setting not possible for NOR dataset
                    sCells[1][0] = CDictionary.GetDictionaryEntry(dshMON.ProbeFieldType.ToString());
                    // Each statistic is formatted independently with the same references ErefE and
                    // ErefH, in the same order as the headings.
                    sCells[1][1] = CSharedObjects.GetFieldStrengthFromPercentString(dshMON.RssAct, dshMON.ErefE, dshMON.ErefH, dshMON.ProbeFieldType, dshMON.TempUnit, dshMON.TempResultsFormat);
                    sCells[1][2] = CSharedObjects.GetFieldStrengthFromPercentString(dshMON.RssMax, dshMON.ErefE, dshMON.ErefH, dshMON.ProbeFieldType, dshMON.TempUnit, dshMON.TempResultsFormat);
                    sCells[1][3] = CSharedObjects.GetFieldStrengthFromPercentString(dshMON.RssAvg, dshMON.ErefE, dshMON.ErefH, dshMON.ProbeFieldType, dshMON.TempUnit, dshMON.TempResultsFormat);
                    sCells[1][4] = CSharedObjects.GetFieldStrengthFromPercentString(dshMON.RssMin, dshMON.ErefE, dshMON.ErefH, dshMON.ProbeFieldType, dshMON.TempUnit, dshMON.TempResultsFormat);
                    if (GPSDataVisible)
                    {
                        // The standard row's position cells are empty strings rather than null.
                        sCells[1][5] = String.Empty;
                        sCells[1][6] = String.Empty;
                        sCells[1][7] = String.Empty;
                    }
                }
                else
                {
                    if (GPSDataVisible) sCells = new String[][] { new String[8] };
                    else sCells = new String[][] { new String[5] };
                }
                sCells[0][0] = dshMON.StandardName;
                // Percent strings are formatted straight from the stored values. A shaped probe
                // needs no unit conversion here.
                sCells[0][1] = CSharedObjects.PercentValueToString(dshMON.RssAct);
                sCells[0][2] = CSharedObjects.PercentValueToString(dshMON.RssMax);
                sCells[0][3] = CSharedObjects.PercentValueToString(dshMON.RssAvg);
                sCells[0][4] = CSharedObjects.PercentValueToString(dshMON.RssMin);
            }
            else
            { // FieldType is scalar
                Boolean IsApplyStandard = dshMON.IsApplyStandard;
                if(IsApplyStandard)
                {
                    if (GPSDataVisible) sCells = new String[][] { new String[8], new String[8] };
                    else sCells = new String[][] { new String[5], new String[5] };
                    sCells[1][0] = dshMON.StandardName;
                    // The standard name and reference values are passed with each call, because
                    // GetPercentOfStndString receives no other context from this class.
                    sCells[1][1] = CSharedObjects.GetPercentOfStndString(dshMON.StandardName, dshMON.RssAct, dshMON.ErefE, dshMON.ErefH, dshMON.Unit, dshMON.ProbeFieldType);
                    sCells[1][2] = CSharedObjects.GetPercentOfStndString(dshMON.StandardName, dshMON.RssMax, dshMON.ErefE, dshMON.ErefH, dshMON.Unit, dshMON.ProbeFieldType);
                    sCells[1][3] = CSharedObjects.GetPercentOfStndString(dshMON.StandardName, dshMON.RssAvg, dshMON.ErefE, dshMON.ErefH, dshMON.Unit, dshMON.ProbeFieldType);
                    sCells[1][4] = CSharedObjects.GetPercentOfStndString(dshMON.StandardName, dshMON.RssMin, dshMON.ErefE, dshMON.ErefH, dshMON.Unit, dshMON.ProbeFieldType);
                    if (GPSDataVisible)
                    {
                        sCells[1][5] = String.Empty;
                        sCells[1][6] = String.Empty;
                        sCells[1][7] = String.Empty;
                    }
                }
                else
                {
                    if (GPSDataVisible) sCells = new String[][] { new String[8] };
                    else sCells = new String[][] { new String[5] };
                }
                // Each statistic is converted separately from Unit to TempUnit and formatted with
                // TempResultsFormat and teNBM.Normal.
                sCells[0][0] = CDictionary.GetDictionaryEntry(dshMON.ProbeFieldType.ToString());
                Double UnitValue = CSharedObjects.UnitConversion(dshMON.RssAct, dshMON.Unit, dshMON.TempUnit);
                sCells[0][1] = CSharedObjects.TriadValueToString(UnitValue, dshMON.TempUnit, dshMON.TempResultsFormat, teNBM.Normal);
                UnitValue = CSharedObjects.UnitConversion(dshMON.RssMax, dshMON.Unit, dshMON.TempUnit);
                sCells[0][2] = CSharedObjects.TriadValueToString(UnitValue, dshMON.TempUnit, dshMON.TempResultsFormat, teNBM.Normal);
                UnitValue = CSharedObjects.UnitConversion(dshMON.RssAvg, dshMON.Unit, dshMON.TempUnit);
                sCells[0][3] = CSharedObjects.TriadValueToString(UnitValue, dshMON.TempUnit, dshMON.TempResultsFormat, teNBM.Normal);
                UnitValue = CSharedObjects.UnitConversion(dshMON.RssMin, dshMON.Unit, dshMON.TempUnit);
                sCells[0][4] = CSharedObjects.TriadValueToString(UnitValue, dshMON.TempUnit, dshMON.TempResultsFormat, teNBM.Normal);
            }
            if (GPSDataVisible)
            {
                // Position cells come from the header, so a MON table always shows one position
                // for its single reading.
                sCells[0][5] = CSharedObjects.LatitudeValueToString(dshMON.GPSLatitude, CApplicationSettings.GPSFormat);
                sCells[0][6] = CSharedObjects.LongitudeValueToString(dshMON.GPSLongitude, CApplicationSettings.GPSFormat);
                sCells[0][7] = CSharedObjects.GPSAltitudeToString(dshMON.GPSAltitude, CApplicationSettings.GPSAltitudeUnit);
            }
            return sCells;
        }
        #endregion ---------------- MON Methods ------------

        #region ------------- HST Methods ------------

        /// <summary>
        /// Fills the HST caption template: $01$ total hours, $02$ minutes, $03$ seconds of the
        /// dataset duration, and $04$ the interval in the shared number format. The duration from
        /// GetDuration is rounded to whole seconds, with midpoints away from zero, before
        /// splitting. For example, 3725.5 s becomes 3726 s, shown as 1 h 2 min 6 s.
        /// </summary>
        public static String GetTableCaptionHST(CDatasetHeaderHST dshHST, Int32 CountSubDSs)
        {
            TimeSpan ts = TimeSpan.FromSeconds(Math.Round(dshHST.GetDuration(CountSubDSs),0, MidpointRounding.AwayFromZero));
            // TimeSpan.Hours wraps at 24, so whole days are folded back in. A duration of 1 day 3
            // h is shown as 27 hours.
            Int32 Hours = ts.Days * 24 + ts.Hours;
            Double Interval = dshHST.Interval;

            String GridCaption = CDictionary.GetDictionaryEntry("labelDSValuesHST");
            GridCaption = GridCaption.Replace("$01$", Hours.ToString());
            GridCaption = GridCaption.Replace("$02$", ts.Minutes.ToString());
            GridCaption = GridCaption.Replace("$03$", ts.Seconds.ToString());
            // The interval is formatted with CSharedObjects.NumberFormatInfo, so its decimal
            // separator does not follow the thread culture.
            GridCaption = GridCaption.Replace("$04$", Interval.ToString(CSharedObjects.NumberFormatInfo));

            // The post-averaging line is appended only after the base placeholders are replaced.
            // The second round of $01$ and $02$ replacements can therefore only reach the appended
            // label. For example, TempPostAvgTime 125 gives Minutes 2 and Seconds 5, written as 02
            // and 05.
            if (dshHST.TempGraphResultsDisplay == teNBM.Post_Averaging)
            {
                Int32 Minutes = dshHST.TempPostAvgTime / 60;
                Int32 Seconds = dshHST.TempPostAvgTime - (Minutes * 60);
                GridCaption += "\n" + CDictionary.GetDictionaryEntry("labelDSPostAvg");
                GridCaption = GridCaption.Replace("$01$", Minutes.ToString("00"));
                GridCaption = GridCaption.Replace("$02$", Seconds.ToString("00"));
            }
            return GridCaption;
        }



        /// <summary>
        /// Heading row for HST tables: Index, date/time and Zero, then either one Post-Avg column
        /// or Max, Avg and Min columns. Each value heading carries the probe field type in
        /// parentheses. The size is 3 plus 1 or 3, plus 3 for GPS, so 4, 6, 7 or 9 cells, the same
        /// formula used per row in GetColumnValueStringsHST.
        /// </summary>
        public static String[] GetColumnCaptionStringsHST(CDatasetHeaderHST dshHST, Boolean GPSDataVisible)
        {

            Int32 iMax = 3;
            if (dshHST.TempGraphResultsDisplay == teNBM.Post_Averaging)
            {
                iMax++;
            }
            else
            {
                iMax += 3;
            }
            if (GPSDataVisible) iMax += 3;
            String[] sCells = new String[iMax];

            // After sizing the array, iMax is reset and reused as the write cursor. Each iMax++
            // writes one cell and advances.
            iMax = 0;
            // The field type label is wrapped in parentheses and appended to every value heading.
            String Unit = " (" + CDictionary.GetDictionaryEntry(dshHST.ProbeFieldType.ToString()) + ")";
            sCells[iMax++] = "Index";
            sCells[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesDateTime");
            sCells[iMax++] = "Zero";
            if (dshHST.TempGraphResultsDisplay == teNBM.Post_Averaging)
            {
                sCells[iMax++] = "Post-Avg" + Unit;
            }
            else
            {
                sCells[iMax++] = "Max" + Unit;
                sCells[iMax++] = "Avg" + Unit;
                sCells[iMax++] = "Min" + Unit;
            }
            if (GPSDataVisible)
            {
                sCells[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLatitude");
                sCells[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLongitude");
                sCells[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesAltitude");
            }
            return sCells;
        }


        /// <summary>
        /// Maps list position Index to a time offset in seconds from StoringDateTime and reports
        /// whether it lies within [XMin, XMax]. Both bounds are inclusive. Index 0 is fixed at 0.
        /// Others count from -Duration: with Count 5, Interval 10 and Duration 50, index 1 gives
        /// -50 + 4 * 10 = -10 and index 4 gives -40. The WPH builders call it with the same
        /// argument pattern.
        /// </summary>
        private static Boolean InsideZoomRangeHST(Int32 Count, Int32 Index, Double Interval, Double Duration, Single XMin, Single XMax, out Double dSeconds)
        { // Only used internal for HST datasets
            if (Index == 0)
            {
                dSeconds = 0.0;
            }
            else
            {
                // The offset depends on Duration as returned by GetDuration, so a header whose
                // GetDuration does not equal Count * Interval moves every offset except index 0.
                dSeconds = -Duration + ((Count - Index) * Interval);
            }

            // The non-short-circuit OR has the same result as || here, since both operands are
            // plain comparisons without side effects.
            if ((dSeconds < XMin) | (dSeconds > XMax))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Status rows for HST are built with the same zoom filter and the same reversed indexing
        /// (row i reads subdataset Count - i - 1) as the string overload, so status row n belongs
        /// to string row n. Each row holds one byte in post-averaging mode, otherwise three for
        /// Max, Avg and Min. Shaped probes get Double.MaxValue as the limit and skip the
        /// comparison, leaving every byte 0.
        /// </summary>
        public static String[][] GetColumnValueStringsHST(CDatasetHeaderHST dshHST, List<CSubDataset> SubDatasets, out Byte[][] SignalStauts, Boolean GPSDataVisible)
        {
            Boolean IsShapedProbe = dshHST.IsShapedProbe;
            Boolean IsPostAvgResults = (dshHST.TempGraphResultsDisplay == teNBM.Post_Averaging);
            Int32 Count = SubDatasets.Count;

            Double dTimeinSekundsFromBeginOfDataset;
            Byte[] ArrCellValues;
            Double EmaxAinUserUnit;
            if (IsShapedProbe)
            {
                EmaxAinUserUnit = Double.MaxValue;
            }
            else
            {
                // In post-averaging mode the displayed values are converted from ThisIsFactor by
                // the string overload. The limit is therefore converted to ThisIsFactor instead of
                // the stored Unit, so that both sides of the comparison share a scale.
                if (IsPostAvgResults)
                {
                    EmaxAinUserUnit = CSharedObjects.UnitConversion(dshHST.ProbeEmaxA, teNBM.Volt_Pr_Meter, teNBM.ThisIsFactor);
                }
                else
                {
                    EmaxAinUserUnit = CSharedObjects.UnitConversion(dshHST.ProbeEmaxA, teNBM.Volt_Pr_Meter, dshHST.Unit);
                }
            }

            // Capacity Count is an upper bound. Rows outside the zoom range are skipped, so the
            // final array can be shorter.
            List<Byte[]> lstSignalStatus = new List<Byte[]>(Count);
            Double Interval = dshHST.Interval;
            // Duration is computed once for the whole list, so each zoom test in the loop uses the
            // same reference point.
            Double Duration = dshHST.GetDuration(Count);
            for (Int32 i = 0; i < Count; i++)
            {
                if (InsideZoomRangeHST(Count, i, Interval, Duration, dshHST.TempXMin, dshHST.TempXMax, out dTimeinSekundsFromBeginOfDataset))
                {
                    // The byte count per row mirrors the value columns of this mode: 1 for
                    // Post-Avg, 3 for Max/Avg/Min.
                    if(IsPostAvgResults)
                    {
                        ArrCellValues = new Byte[1];
                    }
                    else
                    {
                        ArrCellValues = new Byte[3];
                    }
                    if (!IsShapedProbe)
                    {
                        if (IsPostAvgResults)
                        {
                            // TempPostAvgValues is indexed with the same reversal as SubDatasets,
                            // so it must hold at least Count entries for every zoomed row to be
                            // readable.
                            if (dshHST.TempPostAvgValues[Count - i - 1] > EmaxAinUserUnit) ArrCellValues[0] = SignalOD;
                        }
                        else
                        {
                            // The cast requires each element read here to be a CSubDatasetHST. Any
                            // other CSubDataset type throws InvalidCastException.
                            CSubDatasetHST subDSHST = (CSubDatasetHST)SubDatasets[Count - i - 1];
                            if (subDSHST.RssMax > EmaxAinUserUnit) ArrCellValues[0] = SignalOD;
                            if (subDSHST.RssAvg > EmaxAinUserUnit) ArrCellValues[1] = SignalOD;
                            if (subDSHST.RssMin > EmaxAinUserUnit) ArrCellValues[2] = SignalOD;
                        }
                    }
                    lstSignalStatus.Add(ArrCellValues);
                }
            }
            // ToArray produces a jagged Byte array whose row count equals the number of zoomed
            // rows.
            SignalStauts = lstSignalStatus.ToArray();
            return GetColumnValueStringsHST(dshHST, SubDatasets, GPSDataVisible);
        }

        /// <summary>
        /// Builds one string row per subdataset inside the zoom range, walking the list from its
        /// last element to its first. The row label is Count - i, so the first row is labelled
        /// Count and shows subdataset Count - 1. Rows outside the zoom range are dropped, leaving
        /// gaps in the labels.
        /// </summary>
        public static String[][] GetColumnValueStringsHST(CDatasetHeaderHST dshHST, List<CSubDataset> SubDatasets, Boolean GPSDataVisible)
        {
            Boolean IsShapedProbe = dshHST.IsShapedProbe;
            Boolean IsPostAvgResults = (dshHST.TempGraphResultsDisplay == teNBM.Post_Averaging);
            Int32 iMax, Count = SubDatasets.Count;

            Double dTimeinSekundsFromBeginOfDataset, UnitValue;

            CSubDatasetHST subDSHST;
            DateTime dtTime;
            String[] ArrCellValues;
            List<String[]> lstArrCellValues = new List<String[]>(Count);

            Double Interval = dshHST.Interval;
            Double Duration = dshHST.GetDuration(Count);

            for (int i = 0; i < Count; i++)
            {
                if (InsideZoomRangeHST(Count, i, Interval, Duration, dshHST.TempXMin, dshHST.TempXMax, out dTimeinSekundsFromBeginOfDataset))
                {
                    // Row width is recomputed per row with the same formula as
                    // GetColumnCaptionStringsHST, so that headings and rows have matching lengths.
                    iMax = 3;
                    if (IsPostAvgResults)
                    {
                        iMax++;
                    }
                    else
                    {
                        iMax += 3;
                    }
                    if (GPSDataVisible) iMax += 3;
                    ArrCellValues = new String[iMax];

                    // Reversed read: with Count 4, loop index 0 shows SubDatasets[3] and loop
                    // index 3 shows SubDatasets[0].
                    subDSHST = (CSubDatasetHST)SubDatasets[Count - i - 1];

                    iMax = 0;
                    ArrCellValues[iMax++] = (Count - i).ToString();
                    // The offset from InsideZoomRangeHST is cast to Int32 first, which drops
                    // fractional seconds toward zero. For example, -12.7 becomes -12 before being
                    // added to StoringDateTime.
                    dtTime = dshHST.StoringDateTime.AddSeconds((Int32)(dTimeinSekundsFromBeginOfDataset));
                    ArrCellValues[iMax++] = dtTime.ToString(CApplicationSettings.DateAndTimeFormat, CSharedObjects.DateTimeFormatInfo);
                    // The Zero column holds ! for a subdataset whose ZeroingFlag equals
                    // Dataset_field_strength_zero and is empty otherwise.
                    if (subDSHST.ZeroingFlag == teNBM.Dataset_field_strength_zero)
                    {
                        ArrCellValues[iMax++] = "!";
                    }
                    else
                    {
                        ArrCellValues[iMax++] = String.Empty;
                    }
                    // Shaped-probe values are percentages and are formatted without unit
                    // conversion. Other probes go through UnitConversion to TempUnit.
                    if (IsShapedProbe)
                    {
                        if (IsPostAvgResults)
                        {
                            ArrCellValues[iMax++] = CSharedObjects.PercentValueToString(dshHST.TempPostAvgValues[Count - i - 1]);
                        }
                        else
                        {
                            ArrCellValues[iMax++] = CSharedObjects.PercentValueToString(subDSHST.RssMax);
                            ArrCellValues[iMax++] = CSharedObjects.PercentValueToString(subDSHST.RssAvg);
                            ArrCellValues[iMax++] = CSharedObjects.PercentValueToString(subDSHST.RssMin);
                        }
                    }
                    else
                    {
                        if (IsPostAvgResults)
                        {
                            // Post-averaged values are converted from ThisIsFactor to TempUnit,
                            // not from the header's Unit. This matches how the status overload
                            // scales its limit in this mode.
                            UnitValue = CSharedObjects.UnitConversion(dshHST.TempPostAvgValues[Count - i - 1], teNBM.ThisIsFactor, dshHST.TempUnit);
                            ArrCellValues[iMax++] = CSharedObjects.TriadValueToString(UnitValue, dshHST.TempUnit, dshHST.TempResultsFormat, teNBM.Normal);
                        }
                        else
                        {
                            UnitValue = CSharedObjects.UnitConversion(subDSHST.RssMax, dshHST.Unit, dshHST.TempUnit);
                            ArrCellValues[iMax++] = CSharedObjects.TriadValueToString(UnitValue, dshHST.TempUnit, dshHST.TempResultsFormat, teNBM.Normal);
                            UnitValue = CSharedObjects.UnitConversion(subDSHST.RssAvg, dshHST.Unit, dshHST.TempUnit);
                            ArrCellValues[iMax++] = CSharedObjects.TriadValueToString(UnitValue, dshHST.TempUnit, dshHST.TempResultsFormat, teNBM.Normal);
                            UnitValue = CSharedObjects.UnitConversion(subDSHST.RssMin, dshHST.Unit, dshHST.TempUnit);
                            ArrCellValues[iMax++] = CSharedObjects.TriadValueToString(UnitValue, dshHST.TempUnit, dshHST.TempResultsFormat, teNBM.Normal);
                        }
                    }
                    if (GPSDataVisible)
                    {
                        // GPS cells here come from each subdataset, so every row carries its own
                        // position, unlike the header-based N1 and MON rows.
                        ArrCellValues[iMax++] = CSharedObjects.LatitudeValueToString(subDSHST.GPSLatitude, CApplicationSettings.GPSFormat);
                        ArrCellValues[iMax++] = CSharedObjects.LongitudeValueToString(subDSHST.GPSLongitude, CApplicationSettings.GPSFormat);
                        ArrCellValues[iMax++] = CSharedObjects.GPSAltitudeToString(subDSHST.GPSAltitude, CApplicationSettings.GPSAltitudeUnit);
                    }
                    lstArrCellValues.Add(ArrCellValues);
                }
            }
            return lstArrCellValues.ToArray();
        }

        #endregion ------------- HST Methods ------------

        #region ---------------- S1 Methods ------------

        /// <summary>
        /// Chooses between two caption entries depending on whether the spatial dataset has more
        /// than one position. No values are inserted.
        /// </summary>
        public static String GetTableCaptionS1_1(Boolean MoreThanOnePosition)
        {
            if (MoreThanOnePosition)
            {
                return CDictionary.GetDictionaryEntry("labelDSValuesSpatialAvg2");
            }
            else
            {
                return CDictionary.GetDictionaryEntry("labelDSValuesSpatialAvg1");
            }
        }

        public static String GetTableCaptionS1_2()
        {
            return CDictionary.GetDictionaryEntry("labelDSValuesSpatialAvg3");
        }

        /// <summary>
        /// Headings: position label, date/time, and the probe field type as the value heading, plus
        /// GPS. That is 3 or 6 cells, matching each row of GetColumnValueStringsS1.
        /// </summary>
        public static String[] GetColumnCaptionStringsS1(CDatasetHeaderSPA dshSPA, Boolean GPSDataVisible)
        {
            String[] sCell;
            if (GPSDataVisible) sCell = new String[6];
            else sCell = new String[3];

            sCell[0] = "Pos";
            sCell[1] = CDictionary.GetDictionaryEntry("ColumnDSValuesDateTime");
            sCell[2] = CDictionary.GetDictionaryEntry(dshSPA.ProbeFieldType.ToString());
            if (GPSDataVisible)
            {
                sCell[3] = CDictionary.GetDictionaryEntry("ColumnDSValuesLatitude");
                sCell[4] = CDictionary.GetDictionaryEntry("ColumnDSValuesLongitude");
                sCell[5] = CDictionary.GetDictionaryEntry("ColumnDSValuesAltitude");
            }
            return sCell;
        }



        /// <summary>
        /// Status array aligned with GetColumnValueStringsS1. An empty list gives one row, and one
        /// subdataset gives one row flagged from its Rss. N subdatasets give N + 1 rows: row 0, the
        /// average row, stays 0 and row i checks subdataset i - 1. For example, Count 3 gives
        /// status rows 0 to 3, and SubDatasets[2] is tested in row 3.
        /// </summary>
        public static String[][] GetColumnValueStringsS1(CDatasetHeaderSPA dshSPA, List<CSubDataset> SubDatasets, out Byte[][] SignalStatus, Boolean GPSDataVisible)
        {
            Boolean IsShapedProbe = dshSPA.IsShapedProbe;
            Int32 Count = SubDatasets.Count;
            Double EmaxAinUserUnit;
            // Shaped probes use Double.MaxValue as the limit, and their comparisons are skipped
            // below as well, so their bytes stay 0.
            if (IsShapedProbe)
            {
                EmaxAinUserUnit = Double.MaxValue;
            }
            else
            {
                EmaxAinUserUnit = CSharedObjects.UnitConversion(dshSPA.ProbeEmaxA, teNBM.Volt_Pr_Meter, dshSPA.Unit);
            }
            // A count below 1 still yields one status row, so the shape matches the single
            // placeholder row the string overload returns.
            if (Count < 1)
            {
                SignalStatus = new Byte[][] { new Byte[1] };
            }
            else
            {
                if (Count == 1)
                {
                    SignalStatus = new Byte[][] { new Byte[1] };
                    CSubDatasetS1 SubDSS1 = (CSubDatasetS1)SubDatasets[0];
                    if (!IsShapedProbe)
                    {
                        if (SubDSS1.Rss > EmaxAinUserUnit) SignalStatus[0][0] = SignalOD;
                    }
                }
                else
                {
                    // Row 0 is allocated separately and never flagged, because the average row has
                    // no single reading of its own.
                    SignalStatus = new Byte[Count + 1][];
                    SignalStatus[0] = new Byte[1];
                    for (int i = 1; i < Count + 1; i++)
                    {
                        SignalStatus[i] = new Byte[1];
                        CSubDatasetS1 SubDSS1 = (CSubDatasetS1)SubDatasets[i - 1];
                        if (!IsShapedProbe)
                        {
                            if (SubDSS1.Rss > EmaxAinUserUnit) SignalStatus[i][0] = SignalOD;
                        }
                    }
                }
            }
            return GetColumnValueStringsS1(dshSPA, SubDatasets, GPSDataVisible);
        }

        /// <summary>
        /// Builds the spatial-averaging table. Zero subdatasets give one placeholder row. One
        /// subdataset gives one row timed at StoringDateTime. More give Count + 1 rows: rows 1 to
        /// Count show each position, and row 0, labelled 1-Count, shows their mean.
        /// </summary>
        public static String[][] GetColumnValueStringsS1(CDatasetHeaderSPA dshSPA, List<CSubDataset> SubDatasets, Boolean GPSDataVisible)
        {
            CSubDatasetS1 SubDSS1;
            String[][] sCells;
            Double dValue, UnitValue;
            Int32 Count = SubDatasets.Count;            
            DateTime DateTime;

            if (Count < 1)
            { // Should usually not be processed with ThreeColValue = {"1", "Error","Error"}, but the below code lines shall support processing against unexpected states         
                sCells = new String[1][] { new String[] { "1", "Error", "Error" } };
            }
            else if (Count == 1)
            {
                // A single position is shown directly, without an average row, and is labelled 1.
                sCells = new String[1][];
                if (GPSDataVisible) sCells[0] = new String[6];
                else sCells[0] = new String[3];

                SubDSS1 = (CSubDatasetS1)SubDatasets[0];
                sCells[0][0] = "1";
               
                // With one position the row time is the header's StoringDateTime. That
                // subdataset's StoringTime is not used in this case.
                DateTime = dshSPA.StoringDateTime;
                sCells[0][1] = DateTime.ToString(CApplicationSettings.DateAndTimeFormat, CSharedObjects.DateTimeFormatInfo);
                if (dshSPA.IsShapedProbe)
                {
                    sCells[0][2] = CSharedObjects.PercentValueToString(SubDSS1.Rss);
                }
                else
                {
                    // The stored Rss is converted from Unit to TempUnit only for display. The
                    // status overload compares the unconverted value.
                    UnitValue = CSharedObjects.UnitConversion(SubDSS1.Rss, dshSPA.Unit, dshSPA.TempUnit);
                    sCells[0][2] = CSharedObjects.TriadValueToString(UnitValue, dshSPA.TempUnit, dshSPA.TempResultsFormat, teNBM.Normal);
                }
                if (GPSDataVisible)
                {
                    sCells[0][3] = CSharedObjects.LatitudeValueToString(SubDSS1.GPSLatitude, CApplicationSettings.GPSFormat);
                    sCells[0][4] = CSharedObjects.LongitudeValueToString(SubDSS1.GPSLongitude, CApplicationSettings.GPSFormat);
                    sCells[0][5] = CSharedObjects.GPSAltitudeToString(SubDSS1.GPSAltitude, CApplicationSettings.GPSAltitudeUnit);
                }
            }
            else
            {              
                // dValue collects the sum for the mean in row 0. It is set to zero only in this
                // multi-position case, the only case that reads it.
                dValue = 0.0;
                sCells = new String[Count + 1][];

                // All rows are allocated first because row 0 is written after the loop, once the
                // sum is complete.
                for (int i = 0; i < Count + 1; i++)
                {
                    if (GPSDataVisible) sCells[i] = new String[6];
                    else sCells[i] = new String[3];
                }

                for (int i = 1; i < Count + 1; i++)
                {
                    SubDSS1 = (CSubDatasetS1)SubDatasets[i - 1];
                    if (dshSPA.IsShapedProbe)
                    {
                        // Shaped-probe percentages are summed as they are. Other readings are
                        // first converted from Unit to ThisIsFactor, and the mean is converted
                        // from ThisIsFactor to TempUnit afterwards, so averaging happens in that
                        // scale rather than in the display unit.
                        dValue += SubDSS1.Rss;
                    }
                    else
                    {
                        UnitValue = CSharedObjects.UnitConversion(SubDSS1.Rss, dshSPA.Unit, teNBM.ThisIsFactor);
                        dValue += UnitValue;
                    }
                    sCells[i][0] = (i).ToString();
                    // Each position is timed by StoringTime divided by SampleRate. For example,
                    // StoringTime 250 at SampleRate 50 adds 250 * 1000 / 50 = 5000 ms to
                    // StoringDateTime.
                    DateTime = dshSPA.StoringDateTime.AddMilliseconds(SubDSS1.StoringTime * 1000.0 / dshSPA.SampleRate);
                    sCells[i][1] = DateTime.ToString(CApplicationSettings.DateAndTimeFormat, CSharedObjects.DateTimeFormatInfo);
                    if (dshSPA.IsShapedProbe)
                    {
                        sCells[i][2] =  CSharedObjects.PercentValueToString(SubDSS1.Rss);
                    }
                    else
                    {
                        UnitValue = CSharedObjects.UnitConversion(SubDSS1.Rss, dshSPA.Unit, dshSPA.TempUnit);
                        sCells[i][2] = CSharedObjects.TriadValueToString(UnitValue, dshSPA.TempUnit, dshSPA.TempResultsFormat, teNBM.Normal);
                    }
                    if (GPSDataVisible)
                    {
                        sCells[i][3] = CSharedObjects.LatitudeValueToString(SubDSS1.GPSLatitude, CApplicationSettings.GPSFormat);
                        sCells[i][4] = CSharedObjects.LongitudeValueToString(SubDSS1.GPSLongitude, CApplicationSettings.GPSFormat);
                        sCells[i][5] = CSharedObjects.GPSAltitudeToString(SubDSS1.GPSAltitude, CApplicationSettings.GPSAltitudeUnit);
                    }
                }
                // Count is at least 2 in this branch, so the division is well defined. For
                // example, factors 2.0 and 4.0 give a mean of 3.0 before conversion to TempUnit.
                if (dshSPA.IsShapedProbe)
                {
                    dValue = dValue / Count;
                }
                else
                {
                    dValue = dValue / Count;
                }

                // Row 0 is labelled with the position range, e.g. 1-4 for four positions, and
                // shows the header's StoringDateTime.
                sCells[0][0] = "1-" + Count.ToString();
                DateTime = dshSPA.StoringDateTime;
                sCells[0][1] = DateTime.ToString(CApplicationSettings.DateAndTimeFormat, CSharedObjects.DateTimeFormatInfo);
                if (dshSPA.IsShapedProbe)
                {
                    sCells[0][2] = CSharedObjects.PercentValueToString(dValue);
                }
                else
                {
                    // The mean is in ThisIsFactor for scalar probes, so it is converted from that
                    // scale, not from Unit, before formatting.
                    UnitValue = CSharedObjects.UnitConversion(dValue, teNBM.ThisIsFactor, dshSPA.TempUnit);
                    sCells[0][2] = CSharedObjects.TriadValueToString(UnitValue, dshSPA.TempUnit, dshSPA.TempResultsFormat, teNBM.Normal);
                }
                if (GPSDataVisible) // No GPS data shown, due to multiple GPS data positions
                {
                    sCells[0][3] = sCells[0][4] = sCells[0][5] = String.Empty;
                }
            }
            return sCells;
        }
        #endregion ---------------- S1 Methods ------------

        #region -------------- T1 Methods ------------

        /// <summary>
        /// The duration is derived rather than stored: CountSubDSs * TimerInterval seconds. For
        /// example, 90 samples at 2 s give 180 s, shown as 0 h 3 min 0 s. $01$ is the start time in
        /// the application time format, and $05$ is the interval as its default ToString text.
        /// </summary>
        public static String GetTableCaptionTIM(CDatasetHeaderTIM dshTIM, Int32 CountSubDSs)
        {
            TimeSpan ts = TimeSpan.FromSeconds(CountSubDSs * dshTIM.TimerInterval);
            // Whole days are folded into hours, as in the HST caption, because TimeSpan.Hours
            // wraps at 24.
            Int32 Hours = ts.Days * 24 + ts.Hours;
            String GridCaption = CDictionary.GetDictionaryEntry("labelDSValuesTimer");
            GridCaption = GridCaption.Replace("$01$", dshTIM.StoringDateTime.ToString(CApplicationSettings.TimeFormat, CSharedObjects.DateTimeFormatInfo));
            GridCaption = GridCaption.Replace("$02$", Hours.ToString());
            GridCaption = GridCaption.Replace("$03$", ts.Minutes.ToString());
            GridCaption = GridCaption.Replace("$04$", ts.Seconds.ToString());
            // TimerInterval is formatted with the current culture's default ToString. The HST
            // caption uses the shared number format instead.
            GridCaption = GridCaption.Replace("$05$", dshTIM.TimerInterval.ToString());
            // Same post-averaging suffix as the HST caption. The base placeholders are replaced
            // first, so the later $01$ and $02$ replacements touch only the appended label.
            if (dshTIM.TempGraphResultsDisplay == teNBM.Post_Averaging)
            {
                Int32 Minutes = dshTIM.TempPostAvgTime / 60;
                Int32 Seconds = dshTIM.TempPostAvgTime - (Minutes * 60);
                GridCaption += "\n" + CDictionary.GetDictionaryEntry("labelDSPostAvg");
                GridCaption = GridCaption.Replace("$01$", Minutes.ToString("00"));
                GridCaption = GridCaption.Replace("$02$", Seconds.ToString("00"));
            }
            return GridCaption;
        }


        /// <summary>
        /// Same column layout as GetColumnCaptionStringsHST: Index, date/time, Zero, then one
        /// Post-Avg or three Max/Avg/Min headings, then GPS. It is driven by
        /// dshTIM.TempGraphResultsDisplay.
        /// </summary>
        public static String[] GetColumnCaptionStringsT1(CDatasetHeaderTIM dshTIM, Boolean GPSDataVisible)
        {
            Int32 iMax = 3;
            if (dshTIM.TempGraphResultsDisplay == teNBM.Post_Averaging)
            {
                iMax++;
            }
            else
            {
                iMax += 3;
            }
            if (GPSDataVisible) iMax += 3;
            String[] sCells = new String[iMax];

            iMax = 0;

            String Unit = " (" + CDictionary.GetDictionaryEntry(dshTIM.ProbeFieldType.ToString()) + ")";
            sCells[iMax++] = "Index";
            sCells[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesDateTime");
            sCells[iMax++] = "Zero";
            if (dshTIM.TempGraphResultsDisplay == teNBM.Post_Averaging)
            {
                sCells[iMax++] = "Post-Avg" + Unit;
            }
            else
            {
                sCells[iMax++] = "Max" + Unit;
                sCells[iMax++] = "Avg" + Unit;
                sCells[iMax++] = "Min" + Unit;
            }
            if (GPSDataVisible)
            {
                sCells[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLatitude");
                sCells[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLongitude");
                sCells[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesAltitude");
            }
            return sCells;
        }


        /// <summary>
        /// Timer samples are equally spaced and counted from one interval after the start. Index 0
        /// maps to TimerInterval seconds, and index 4 at 2.5 s maps to 12.5 s. The result serves
        /// both as the inclusive zoom test and as the offset added to StoringDateTime. The LFT and
        /// DCT builders call it too.
        /// </summary>
        private static Boolean InsideZoomRangeTIM(Int32 Count, Int32 Index, Single TimerInterval, Single XMin, Single XMax, out Single rSeconds)
        { // Only used internal for TIM datasets
            rSeconds = ((Index + 1) * TimerInterval);

            if ((rSeconds < XMin) | (rSeconds > XMax))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// T1 status rows follow list order, without the reversal used by HST, and use the same
        /// zoom filter as the string overload. In post-averaging mode, TempPostAvgValuesE[i] is
        /// compared with the limit in the ThisIsFactor scale. Otherwise the RssMax, RssAvg and
        /// RssMin of each CSubDatasetT1 are compared with the limit in the stored Unit.
        /// </summary>
        public static String[][] GetColumnValueStringsT1(CDatasetHeaderTIM dshTIM, List<CSubDataset> SubDatasets, out Byte[][] SignalStatus, Boolean GPSDataVisible)
        {
            Boolean IsShapedProbe = dshTIM.IsShapedProbe;
            Boolean IsPostAvgResults = (dshTIM.TempGraphResultsDisplay == teNBM.Post_Averaging);
            Int32 Count = SubDatasets.Count;

            Byte[] ArrCellValues;
            Double EmaxAinUserUnit;
            if (IsShapedProbe)
            {
                EmaxAinUserUnit = Double.MaxValue;
            }
            else
            {
                // The limit scale depends on mode, as in the HST status overload: ThisIsFactor for
                // post-averaged values, Unit for raw statistics.
                if (IsPostAvgResults)
                {
                    EmaxAinUserUnit = CSharedObjects.UnitConversion(dshTIM.ProbeEmaxA, teNBM.Volt_Pr_Meter, teNBM.ThisIsFactor);
                }
                else
                {
                    EmaxAinUserUnit = CSharedObjects.UnitConversion(dshTIM.ProbeEmaxA, teNBM.Volt_Pr_Meter, dshTIM.Unit);
                }
            }

            Single rTime;
            List<Byte[]> lstSignalStatus = new List<Byte[]>(Count);

            for (Int32 i = 0; i < Count; i++)
            {
                if (InsideZoomRangeTIM(Count, i, dshTIM.TimerInterval, dshTIM.TempXMin, dshTIM.TempXMax, out rTime))
                {
                    if (IsPostAvgResults)
                    {
                        ArrCellValues = new Byte[1];
                    }
                    else
                    {
                        ArrCellValues = new Byte[3];
                    }                    
                    if (!IsShapedProbe)
                    {
                        if (IsPostAvgResults)
                        {
                            // TempPostAvgValuesE is indexed by list position, so it must be at
                            // least as long as SubDatasets.
                            if (dshTIM.TempPostAvgValuesE[i] > EmaxAinUserUnit) ArrCellValues[0] = SignalOD;
                        }
                        else
                        {
                            CSubDatasetT1 subDST1 = (CSubDatasetT1)SubDatasets[i];
                            if (subDST1.RssMax > EmaxAinUserUnit) ArrCellValues[0] = SignalOD;
                            if (subDST1.RssAvg > EmaxAinUserUnit) ArrCellValues[1] = SignalOD;
                            if (subDST1.RssMin > EmaxAinUserUnit) ArrCellValues[2] = SignalOD;
                        }
                    }
                    lstSignalStatus.Add(ArrCellValues);
                }
            }
            SignalStatus = lstSignalStatus.ToArray();
            return GetColumnValueStringsT1(dshTIM, SubDatasets, GPSDataVisible); 
        }

        /// <summary>
        /// Builds T1 rows. Each has index label i + 1, a time of StoringDateTime plus (i + 1) *
        /// TimerInterval seconds, the Zero marker, then either one post-averaged value or
        /// Max/Avg/Min, then GPS from each subdataset. The seconds are added without truncation.
        /// </summary>
        public static String[][] GetColumnValueStringsT1(CDatasetHeaderTIM dshTIM, List<CSubDataset> SubDatasets, Boolean GPSDataVisible)
        {
            Boolean IsShapedProbe = dshTIM.IsShapedProbe;
            Boolean IsPostAvgResults = (dshTIM.TempGraphResultsDisplay == teNBM.Post_Averaging);
            Int32 iMax, Count = SubDatasets.Count;

            Double UnitValue;
            CSubDatasetT1 subDST1;
            DateTime dtTime;
            String[] ArrCellValues;
            List<String[]> lstArrCellValues = new List<String[]>(Count);

            Single rTime;
            for (Int32 i = 0; i < Count; i++)
            {
                if (InsideZoomRangeTIM(Count, i, dshTIM.TimerInterval, dshTIM.TempXMin, dshTIM.TempXMax, out rTime))
                {
                    iMax = 3;
                    if (IsPostAvgResults)
                    {
                        iMax++;
                    }
                    else
                    {
                        iMax += 3;
                    }
                    if (GPSDataVisible) iMax += 3;
                    ArrCellValues = new String[iMax];

                    // Rows read the list forward, so row labels increase with list position, and
                    // filtered-out rows leave gaps.
                    subDST1 = (CSubDatasetT1)SubDatasets[i];

                    iMax = 0;
                    ArrCellValues[iMax++] = (i + 1).ToString();
                    // rTime comes from InsideZoomRangeTIM and is used here as the time offset, so
                    // the displayed time and the zoom test always agree.
                    dtTime = dshTIM.StoringDateTime.AddSeconds(rTime);
                    ArrCellValues[iMax++] = dtTime.ToString(CApplicationSettings.DateAndTimeFormat, CSharedObjects.DateTimeFormatInfo);
                    // ! marks subdatasets whose ZeroingFlag equals Dataset_field_strength_zero,
                    // and the cell is empty otherwise.
                    if (subDST1.ZeroingFlag == teNBM.Dataset_field_strength_zero)
                    {
                        ArrCellValues[iMax++] = "!";
                    }
                    else
                    {
                        ArrCellValues[iMax++] = String.Empty;
                    }

                    if (IsShapedProbe)
                    {
                        if (IsPostAvgResults)
                        {
                            ArrCellValues[iMax++] = CSharedObjects.PercentValueToString(dshTIM.TempPostAvgValuesE[i]);
                        }
                        else
                        {
                            ArrCellValues[iMax++] = CSharedObjects.PercentValueToString(subDST1.RssMax);
                            ArrCellValues[iMax++] = CSharedObjects.PercentValueToString(subDST1.RssAvg);
                            ArrCellValues[iMax++] = CSharedObjects.PercentValueToString(subDST1.RssMin);
                        }
                    }
                    else
                    {
                        if (IsPostAvgResults)
                        {
                            // Post-averaged values are converted from ThisIsFactor, as the status
                            // overload assumes when it scales its limit.
                            UnitValue = CSharedObjects.UnitConversion(dshTIM.TempPostAvgValuesE[i], teNBM.ThisIsFactor, dshTIM.TempUnit);
                            ArrCellValues[iMax++] = CSharedObjects.TriadValueToString(UnitValue, dshTIM.TempUnit, dshTIM.TempResultsFormat, teNBM.Normal);
                        }
                        else
                        {
                            UnitValue = CSharedObjects.UnitConversion(subDST1.RssMax, dshTIM.Unit, dshTIM.TempUnit);
                            ArrCellValues[iMax++] = CSharedObjects.TriadValueToString(UnitValue, dshTIM.TempUnit, dshTIM.TempResultsFormat, teNBM.Normal);
                            UnitValue = CSharedObjects.UnitConversion(subDST1.RssAvg, dshTIM.Unit, dshTIM.TempUnit);
                            ArrCellValues[iMax++] = CSharedObjects.TriadValueToString(UnitValue, dshTIM.TempUnit, dshTIM.TempResultsFormat, teNBM.Normal);
                            UnitValue = CSharedObjects.UnitConversion(subDST1.RssMin, dshTIM.Unit, dshTIM.TempUnit);
                            ArrCellValues[iMax++] = CSharedObjects.TriadValueToString(UnitValue, dshTIM.TempUnit, dshTIM.TempResultsFormat, teNBM.Normal);
                        }
                    }
                    if (GPSDataVisible)
                    {
                        ArrCellValues[iMax++] = CSharedObjects.LatitudeValueToString(subDST1.GPSLatitude, CApplicationSettings.GPSFormat);
                        ArrCellValues[iMax++] = CSharedObjects.LongitudeValueToString(subDST1.GPSLongitude, CApplicationSettings.GPSFormat);
                        ArrCellValues[iMax++] = CSharedObjects.GPSAltitudeToString(subDST1.GPSAltitude, CApplicationSettings.GPSAltitudeUnit);
                    }
                    lstArrCellValues.Add(ArrCellValues);
                }
            }
            return lstArrCellValues.ToArray();
        }
        #endregion -------------- T1 Methods ------------


        #region -------------- C1 Methods ------------
        /// <summary>
        /// For Conditional_limit_ranges, the labelDSValuesCond1_1 template gets the upper threshold
        /// in $01$ and the lower one in $02$. For any other StoreCondition, only the upper
        /// threshold is appended after labelDSValuesCond1. Thresholds are shown as percentages for
        /// shaped probes and otherwise formatted with dshCON.Unit.
        /// </summary>
        public static String GetTableCaptionC1(CDatasetHeaderCON dshCON)
        {
            String sThresholdValue;
            if (dshCON.IsShapedProbe)
            {
                sThresholdValue = CSharedObjects.PercentValueToString(dshCON.UpperThreshold);
            }
            else
            {
                sThresholdValue = CSharedObjects.TriadValueToString(dshCON.UpperThreshold, dshCON.Unit, dshCON.TempResultsFormat, teNBM.Normal);
            }

            String NewCaption;
            // sThresholdValue already holds the upper threshold and is overwritten with the lower
            // one only after $01$ has been replaced.
            if (dshCON.StoreCondition == teNBM.Conditional_limit_ranges)
            {
                NewCaption = CDictionary.GetDictionaryEntry("labelDSValuesCond1_1");
                NewCaption = NewCaption.Replace("$01$", sThresholdValue);
                if (dshCON.IsShapedProbe)
                {
                    sThresholdValue = CSharedObjects.PercentValueToString(dshCON.LowerThreshold);
                }
                else
                {
                    sThresholdValue = CSharedObjects.TriadValueToString(dshCON.LowerThreshold, dshCON.Unit, dshCON.TempResultsFormat, teNBM.Normal);
                }
                NewCaption = NewCaption.Replace("$02$", sThresholdValue);
            }
            else
            {
                NewCaption = CDictionary.GetDictionaryEntry("labelDSValuesCond1");
                NewCaption = NewCaption + sThresholdValue;
            }
            return NewCaption;
        }

        public static String GetTableCaptionC1a()
        {
            String sCaption = CDictionary.GetDictionaryEntry("labelDSValuesCond2");
            return sCaption;
        }

        /// <summary>
        /// The column count depends on both flags: 3 base cells, plus 1 status cell, plus 3 GPS
        /// cells, giving 3, 4, 6 or 7. The status column is at index 3, so GPS headings start at
        /// index 3 or 4.
        /// </summary>
        public static String[] GetColumnCaptionStringsC1(CDatasetHeaderCON dshCON, Boolean StatusVisible, Boolean GPSDataVisible)
        {
            Int32 iMax;
            String[] sCell;


            if ((StatusVisible) & (GPSDataVisible))
            {
                sCell = new String[7];
            }
            else if (StatusVisible)
            {
                sCell = new String[4];
            }
            else if (GPSDataVisible)
            {
                sCell = new String[6];
            }
            else
            {
                sCell = new String[3];
            }
            sCell[0] = "Index";
            sCell[1] = CDictionary.GetDictionaryEntry("ColumnDSValuesDateTime");
            sCell[2] = CDictionary.GetDictionaryEntry(dshCON.ProbeFieldType.ToString());
            if (StatusVisible)
            {
                // The status heading uses the raw enum name of ProbeFieldType in brackets, not a
                // dictionary entry.
                sCell[3] = "Status [" + dshCON.ProbeFieldType.ToString() + "]"; 
            }
            if (GPSDataVisible)
            {
                // The cursor starts after the base cells and skips the status cell when it is
                // present, so the last GPS heading lands in the final array slot.
                iMax = 3;
                if (StatusVisible)
                {
                    iMax++;
                }
                sCell[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLatitude");
                sCell[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLongitude");
                sCell[iMax] = CDictionary.GetDictionaryEntry("ColumnDSValuesAltitude");
            }
            return sCell;
        }


        /// <summary>
        /// Converts a stored sample position to seconds, e.g. StoringTime 500 at SampleRate 100
        /// gives 5 s, and tests it against the inclusive zoom range. With SampleRate 0, Single
        /// division gives infinity, or NaN when StoringTime is also 0. NaN fails both comparisons
        /// and so counts as inside.
        /// </summary>
        private static Boolean InsideZoomRangeCON(Single StoringTime, Single SampleRate, Single XMin, Single XMax, out Single rSeconds)
        { // Only used internal for CON datasets
            rSeconds = StoringTime / SampleRate;

            if ((rSeconds < XMin) | (rSeconds > XMax))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// C1 status gives one byte per zoomed row, compared with the probe limit converted into
        /// Unit, and shaped probes stay 0. Each row's time comes from that subdataset's own
        /// StoringTime, so the zoom test does not assume equal spacing.
        /// </summary>
        public static String[][] GetColumnValueStringsC1(CDatasetHeaderCON dshCON, List<CSubDataset> SubDatasets, Boolean StatusVisible, out Byte[][] SignalStatus, Boolean GPSDataVisible)
        {
            Boolean IsShapedProbe = dshCON.IsShapedProbe;
            Int32 Count = SubDatasets.Count;

            CSubDatasetC1 subDSC1;
            Byte[] ArrCellValues;
            Double EmaxAinUserUnit;
            Single SampleRate = dshCON.SampleRate;
            Single rTime;
            if (IsShapedProbe)
            {
                EmaxAinUserUnit = Double.MaxValue;
            }
            else
            {
                EmaxAinUserUnit = CSharedObjects.UnitConversion(dshCON.ProbeEmaxA, teNBM.Volt_Pr_Meter, dshCON.Unit);
            }

            List<Byte[]> lstSignalStatus = new List<Byte[]>(Count);
            for (Int32 i = 0; i < Count; i++)
            {
                // The cast runs before the zoom test, so every element must be a CSubDatasetC1,
                // including those that end up filtered out.
                subDSC1 = (CSubDatasetC1)SubDatasets[i];
                if (InsideZoomRangeCON(subDSC1.StoringTime, SampleRate, dshCON.TempXMin, dshCON.TempXMax, out rTime))
                {
                    ArrCellValues = new Byte[1];
                    if (!IsShapedProbe)
                    {
                        if (subDSC1.Rss > EmaxAinUserUnit) ArrCellValues[0] = SignalOD;
                    }
                    lstSignalStatus.Add(ArrCellValues);
                }
            }
            SignalStatus = lstSignalStatus.ToArray();
            return GetColumnValueStringsC1(dshCON, SubDatasets, StatusVisible, GPSDataVisible);
        }

        /// <summary>
        /// C1 rows keep the original list position as index label (i + 1), so filtered-out rows
        /// leave gaps in the numbering. The row width is chosen from both flags with the same 3, 4,
        /// 6, 7 scheme as the headings.
        /// </summary>
        public static String[][] GetColumnValueStringsC1(CDatasetHeaderCON dshCON, List<CSubDataset> SubDatasets, Boolean StatusVisible, Boolean GPSDataVisible)
        {
            Boolean IsShapedProbe = dshCON.IsShapedProbe;
            Int32 iMax, Count = SubDatasets.Count;

            Double UnitValue;
            CSubDatasetC1 subDSC1;
            String[] ArrCellValues;
            Single SampleRate = dshCON.SampleRate;
            Single rTime;
            DateTime dtTime;
            List<String[]> lstArrCellValues = new List<String[]>(Count);
            for (Int32 i = 0; i < Count; i++)
            {
                subDSC1 = (CSubDatasetC1)SubDatasets[i];
                if (InsideZoomRangeCON(subDSC1.StoringTime, SampleRate, dshCON.TempXMin, dshCON.TempXMax, out rTime))
                {
                    if ((StatusVisible) & (GPSDataVisible))
                    {
                        ArrCellValues = new String[7];
                    }
                    else if (StatusVisible)
                    {
                        ArrCellValues = new String[4];
                    }
                    else if (GPSDataVisible)
                    {
                        ArrCellValues = new String[6];
                    }
                    else
                    {
                        ArrCellValues = new String[3];
                    }
                    ArrCellValues[0] = (i + 1).ToString();
                    // The row time is the start time plus StoringTime / SampleRate seconds, as
                    // computed by InsideZoomRangeCON.
                    dtTime = dshCON.StoringDateTime.AddSeconds(rTime);
                    ArrCellValues[1] = dtTime.ToString(CApplicationSettings.DateAndTimeFormat, CSharedObjects.DateTimeFormatInfo);
                    if (dshCON.IsShapedProbe)
                    {
                        ArrCellValues[2] = CSharedObjects.PercentValueToString(subDSC1.Rss);
                    }
                    else
                    {
                        UnitValue = CSharedObjects.UnitConversion(subDSC1.Rss, dshCON.Unit, dshCON.TempUnit);
                        ArrCellValues[2] = CSharedObjects.TriadValueToString(UnitValue, dshCON.TempUnit, dshCON.TempResultsFormat, teNBM.Normal);
                    }
                    if (StatusVisible)
                    {
                        // When shown, the status cell holds F for Complies_with_condition, L for
                        // Not_comply_with_condition, and - for any other ConditionFlag.
                        if (subDSC1.ConditionFlag == teNBM.Complies_with_condition)
                        {
                            ArrCellValues[3] = "F";
                        }
                        else if (subDSC1.ConditionFlag == teNBM.Not_comply_with_condition)
                        {
                            ArrCellValues[3] = "L";
                        }
                        else
                        {
                            ArrCellValues[3] = "-";
                        }
                    }
                    if (GPSDataVisible)
                    {
                        // GPS cells start after the optional status cell, at index 3 or 4. The
                        // last write does not advance iMax because the array ends there.
                        iMax = 3;
                        if (StatusVisible)
                        {
                            iMax++;
                        }
                        ArrCellValues[iMax++] = CSharedObjects.LatitudeValueToString(subDSC1.GPSLatitude, CApplicationSettings.GPSFormat);
                        ArrCellValues[iMax++] = CSharedObjects.LongitudeValueToString(subDSC1.GPSLongitude, CApplicationSettings.GPSFormat);
                        ArrCellValues[iMax] = CSharedObjects.GPSAltitudeToString(subDSC1.GPSAltitude, CApplicationSettings.GPSAltitudeUnit);
                    }
                    lstArrCellValues.Add(ArrCellValues);
                }
            }
            return lstArrCellValues.ToArray();
        }

        #endregion -------------- C1 Methods ------------


        #region ---------------- EHP Methods ---------------
         
        /// <summary>
        /// Returns a fixed per-unit ceiling used as the limit for EHP-type datasets. V2_Pr_m2 and
        /// NoCorrectUnit return Single.MaxValue, so their values are in practice never flagged. Any
        /// unit not listed falls through to 0, so every positive value in such a unit is flagged.
        /// </summary>
        public static Double SignalMaxForValueEHPLimit(teNBM Unit)
        {
            switch (Unit)
            {
                case teNBM.Volt_Pr_MeterSquare:
                    return 1000; 

                case teNBM.kVolt_Pr_Meter:
                    return 100;

                case teNBM.uAmps_Pr_Meter:
                    return 100;
                
                case teNBM.mAmps_Pr_Meter:
                    return 10;
                
                case teNBM.Gamma:
                    return 1000;
                
                case teNBM.Tesla:
                    return 100;
                
                case teNBM.Ampere_Pr_Meter:
                    return 7957.747155;
                
                case teNBM.Waatslaag:
                    return 79.57747155;
                
                case teNBM.V2_Pr_m2:
                case teNBM.NoCorrectUnit:
                    // Single.MaxValue is widened to Double here, which leaves its value unchanged.
                    return Single.MaxValue;

                default:
                   break;
            }
            return 0;          
        }

        /// <summary>
        /// Returns SignalOD when dVal is strictly above SignalMaxForValueEHPLimit(Unit), otherwise
        /// 0. A value equal to the ceiling is not flagged: 100 in kVolt_Pr_Meter gives 0, and 100.1
        /// gives SignalOD.
        /// </summary>
        public static Byte SignalStatusForValueEHPLimit(teNBM Unit, Double dVal)
        {
            Double EmaxAinUserUnit = SignalMaxForValueEHPLimit(Unit);
            
            if (dVal > EmaxAinUserUnit) return SignalOD;
            return 0;
        }

        /// <summary>
        /// Shortcut for LFM headings without GPS, giving seven cells.
        /// </summary>
        public static String[] GetColumnCaptionStringsLFM(CDatasetHeaderLFM dshLFM)
        {
            return GetColumnCaptionStringsLFM(dshLFM, false);
        }

        /// <summary>
        /// Seven headings: type-of-result, Actual, Maximum, Average, Minimum, frequency and span,
        /// plus three GPS headings. The value side writes the four statistics in the same order.
        /// </summary>
        public static String[] GetColumnCaptionStringsLFM(CDatasetHeaderLFM dshLFM, Boolean GPSDataVisible)
        {
            int iMax = 7;
            if (GPSDataVisible) iMax += 3;
            String[] sCell = new String[iMax];

            iMax = 0;
            sCell[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesTypeOfResult");
            sCell[iMax++] = "Actual";
            sCell[iMax++] = "Maximum";
            sCell[iMax++] = "Average";
            sCell[iMax++] = "Minimum";
            sCell[iMax++] = CDictionary.GetDictionaryEntry("labelFrequency");
            sCell[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesSpan");
            if (GPSDataVisible)
            {
                sCell[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLatitude");
                sCell[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLongitude");
                sCell[iMax] = CDictionary.GetDictionaryEntry("ColumnDSValuesAltitude");
            }
            return sCell;
        }

        public static String[][] GetColumnValueStringsLFM(CDatasetHeaderLFM dshLFM)
        {
            return GetColumnValueStringsLFM(dshLFM, false);
        }

        /// <summary>
        /// LFM status has four bytes, for RssAct, RssMax, RssAvg and RssMin. Each is checked
        /// against the fixed EHP ceiling for the stored Unit rather than a probe limit, and no
        /// shaped-probe test applies.
        /// </summary>
        public static String[][] GetColumnValueStringsLFM(CDatasetHeaderLFM dshLFM, out Byte[][] SignalStatus)
        {
            SignalStatus = new Byte[][] { new Byte[4] };

            SignalStatus[0][0] = SignalStatusForValueEHPLimit(dshLFM.Unit, dshLFM.RssAct);
            SignalStatus[0][1] = SignalStatusForValueEHPLimit(dshLFM.Unit, dshLFM.RssMax);
            SignalStatus[0][2] = SignalStatusForValueEHPLimit(dshLFM.Unit, dshLFM.RssAvg);
            SignalStatus[0][3] = SignalStatusForValueEHPLimit(dshLFM.Unit, dshLFM.RssMin);

            return GetColumnValueStringsLFM(dshLFM, false);
        }

        /// <summary>
        /// Builds one row: the result type from GetEHPResultTyp(FieldTyp), four statistics
        /// converted with UnitConversionEHP, then the peak frequency for Narrowband_tuned or the
        /// wideband label otherwise, then the span. With GPS, if the formatted actual value is the
        /// text --, all three GPS cells are set to -- instead of showing a position.
        /// </summary>
        public static String[][] GetColumnValueStringsLFM(CDatasetHeaderLFM dshLFM, Boolean GPSDataVisible)
        {
            Int32 iMax = 7;
            if (GPSDataVisible) iMax += 3;
            String[][] saCellsReadOnly = new String[][] { new String[iMax] };

            // The result-type label is derived from FieldTyp through GetEHPResultTyp, not from
            // ResultType as in the N1 headings.
            teNBM eResult = CSharedObjects.GetEHPResultTyp(dshLFM.FieldTyp);
            saCellsReadOnly[0][0] = CDictionary.GetDictionaryEntry(eResult.ToString());

            Double UnitValue = CSharedObjects.UnitConversionEHP(dshLFM.RssAct, dshLFM.Unit, dshLFM.TempUnit);
            saCellsReadOnly[0][1] =  CSharedObjects.TriadValueToString(UnitValue, dshLFM.TempUnit, dshLFM.TempResultsFormat, teNBM.Normal) ;
            UnitValue = CSharedObjects.UnitConversionEHP(dshLFM.RssMax, dshLFM.Unit, dshLFM.TempUnit);
            saCellsReadOnly[0][2] =  CSharedObjects.TriadValueToString(UnitValue, dshLFM.TempUnit, dshLFM.TempResultsFormat, teNBM.Normal);
            UnitValue = CSharedObjects.UnitConversionEHP(dshLFM.RssAvg, dshLFM.Unit, dshLFM.TempUnit);
            saCellsReadOnly[0][3] =  CSharedObjects.TriadValueToString(UnitValue, dshLFM.TempUnit, dshLFM.TempResultsFormat, teNBM.Normal);
            UnitValue = CSharedObjects.UnitConversionEHP(dshLFM.RssMin, dshLFM.Unit, dshLFM.TempUnit);
            saCellsReadOnly[0][4] =  CSharedObjects.TriadValueToString(UnitValue, dshLFM.TempUnit, dshLFM.TempResultsFormat, teNBM.Normal);
            // Only Narrowband_tuned shows a frequency. Every other FreqMode shows the wideband
            // label.
            if (dshLFM.FreqMode == teNBM.Narrowband_tuned)
            {
                saCellsReadOnly[0][5] = CSharedObjects.FreqToVariableTriadStringEHP(dshLFM.Span, dshLFM.PeakFreq);
            }
            else
            {
                saCellsReadOnly[0][5] = CDictionary.GetDictionaryEntry("ColumnDSValuesWideband");
            }
            saCellsReadOnly[0][6] = CSharedObjects.EHPSpanToString(dshLFM.Span);
            if (GPSDataVisible)
            {
                // The actual-value cell is tested before the GPS cells are written, so the GPS
                // cells follow the dash marker of that one cell.
                if (saCellsReadOnly[0][1] == "--")
                {
                    saCellsReadOnly[0][7] = saCellsReadOnly[0][8] = saCellsReadOnly[0][9] = "--";
                }
                else
                {
                    saCellsReadOnly[0][7] = CSharedObjects.LatitudeValueToString(dshLFM.GPSLatitude, CApplicationSettings.GPSFormat);
                    saCellsReadOnly[0][8] = CSharedObjects.LongitudeValueToString(dshLFM.GPSLongitude, CApplicationSettings.GPSFormat);
                    saCellsReadOnly[0][9] =  CSharedObjects.GPSAltitudeToString(dshLFM.GPSAltitude, CApplicationSettings.GPSAltitudeUnit);
                }
            }
            return saCellsReadOnly;
        }

        #endregion ---------------- EHP Methods ------------

        #region ---------------- EHP_3D Hf Methods ------------

        public static String[] GetColumnCaptionStringsLF3(CDatasetHeaderLF3 dshLF3)
        {
            return GetColumnCaptionStringsLF3(dshLF3, false);
        }
        /// <summary>
        /// Headings for a three-axis EHP reading: type-of-result, Actual, Actual X, Y and Z,
        /// frequency and span, plus GPS. That is 7 or 10 cells.
        /// </summary>
        public static String[] GetColumnCaptionStringsLF3(CDatasetHeaderLF3 dshLF3, Boolean GPSDataVisible)
        {
            int iMax = 7;
            if (GPSDataVisible) iMax += 3;
            String[] sCell = new String[iMax];

            iMax = 0;

            sCell[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesTypeOfResult");
            sCell[iMax++] = "Actual";
            sCell[iMax++] = "Actual X";
            sCell[iMax++] = "Actual Y";
            sCell[iMax++] = "Actual Z";
            sCell[iMax++] = CDictionary.GetDictionaryEntry("labelFrequency");
            sCell[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesSpan");
            if (GPSDataVisible)
            {
                sCell[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLatitude");
                sCell[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLongitude");
                sCell[iMax] = CDictionary.GetDictionaryEntry("ColumnDSValuesAltitude");
            }
            return sCell;
        }

        public static String[][] GetColumnValueStringsLF3(CDatasetHeaderLF3 dshLF3)
        {
            return GetColumnValueStringsLF3(dshLF3, false);
        }

        /// <summary>
        /// LF3 status has four bytes, for RssAct, XAct, YAct and ZAct, matching value cells 1 to 4,
        /// each checked against the fixed EHP ceiling for Unit.
        /// </summary>
        public static String[][] GetColumnValueStringsLF3(CDatasetHeaderLF3 dshLF3, out Byte[][] SignalStatus)
        {
            SignalStatus = new Byte[][] { new Byte[4] };

            SignalStatus[0][0] = SignalStatusForValueEHPLimit(dshLF3.Unit, dshLF3.RssAct);
            SignalStatus[0][1] = SignalStatusForValueEHPLimit(dshLF3.Unit, dshLF3.XAct);
            SignalStatus[0][2] = SignalStatusForValueEHPLimit(dshLF3.Unit, dshLF3.YAct);
            SignalStatus[0][3] = SignalStatusForValueEHPLimit(dshLF3.Unit, dshLF3.ZAct);

            return GetColumnValueStringsLF3(dshLF3, false);
        }
        /// <summary>
        /// Same row shape as the LFM builder, with the actual RSS and the three axis readings in
        /// cells 1 to 4 instead of four statistics. Each is converted with UnitConversionEHP from
        /// Unit to TempUnit.
        /// </summary>
        public static String[][] GetColumnValueStringsLF3(CDatasetHeaderLF3 dshLF3, Boolean GPSDataVisible)
        {
            Int32 iMax = 7;
            if (GPSDataVisible) iMax += 3;
            String[][] saCellsReadOnly = new String[][] { new String[iMax] };

            teNBM eResult = CSharedObjects.GetEHPResultTyp(dshLF3.FieldTyp);
            saCellsReadOnly[0][0] = CDictionary.GetDictionaryEntry(eResult.ToString());
            Double UnitValue = CSharedObjects.UnitConversionEHP(dshLF3.RssAct, dshLF3.Unit, dshLF3.TempUnit);
            saCellsReadOnly[0][1] = CSharedObjects.TriadValueToString(UnitValue, dshLF3.TempUnit, dshLF3.TempResultsFormat, teNBM.Normal);
            UnitValue = CSharedObjects.UnitConversionEHP(dshLF3.XAct, dshLF3.Unit, dshLF3.TempUnit);
            saCellsReadOnly[0][2] = CSharedObjects.TriadValueToString(UnitValue, dshLF3.TempUnit, dshLF3.TempResultsFormat, teNBM.Normal);
            UnitValue = CSharedObjects.UnitConversionEHP(dshLF3.YAct, dshLF3.Unit, dshLF3.TempUnit);
            saCellsReadOnly[0][3] = CSharedObjects.TriadValueToString(UnitValue, dshLF3.TempUnit, dshLF3.TempResultsFormat, teNBM.Normal);
            UnitValue = CSharedObjects.UnitConversionEHP(dshLF3.ZAct, dshLF3.Unit, dshLF3.TempUnit);
            saCellsReadOnly[0][4] = CSharedObjects.TriadValueToString(UnitValue, dshLF3.TempUnit, dshLF3.TempResultsFormat, teNBM.Normal);

            if (dshLF3.FreqMode == teNBM.Narrowband_tuned)
            {
                saCellsReadOnly[0][5] = CSharedObjects.FreqToVariableTriadStringEHP(dshLF3.Span, dshLF3.PeakFreq);
            }
            else
            {
                saCellsReadOnly[0][5] = CDictionary.GetDictionaryEntry("ColumnDSValuesWideband");
            }

            saCellsReadOnly[0][6] = CSharedObjects.EHPSpanToString(dshLF3.Span); 


            if (GPSDataVisible)
            {
                // String.Compare returns 0 only when the actual-value text compares equal to --.
                // That case turns all three GPS cells into --.
                if (String.Compare(saCellsReadOnly[0][1], "--") == 0)
                {
                    saCellsReadOnly[0][7] = saCellsReadOnly[0][8] = saCellsReadOnly[0][9] = "--";
                }
                else
                {
                    saCellsReadOnly[0][7] = CSharedObjects.LatitudeValueToString(dshLF3.GPSLatitude, CApplicationSettings.GPSFormat);
                    saCellsReadOnly[0][8] = CSharedObjects.LongitudeValueToString(dshLF3.GPSLongitude, CApplicationSettings.GPSFormat);
                    saCellsReadOnly[0][9] = CSharedObjects.GPSAltitudeToString(dshLF3.GPSAltitude, CApplicationSettings.GPSAltitudeUnit);
                }
            }
            return saCellsReadOnly;
        }

        #endregion ---------------- EHP_3D Hf Methods ------------


        #region -------------- LFS Methods ------------
        /// <summary>
        /// Builds the LFS title: the span, then an averaging count for Measured_rms results only,
        /// then either the highest peak value with its frequency in parentheses (Narrowband_tuned)
        /// or the wideband value. RssRT is converted with UnitConversionEHP before formatting.
        /// </summary>
        public static String GetTableCaptionLFS(CDatasetHeaderLFS dshLFS, Int32 CountSubDSs)
        {
            String sTitle, sMaxAct, sFreq;
            Double UnitValue;

            Int32 ActualAveragingValue = dshLFS.AvgSamples;
            sTitle = CDictionary.GetDictionaryEntry("label1DSValuesLFS");
            sTitle += ": " + CDictionary.GetDictionaryEntry("ColumnDSValuesSpan") + " " + CSharedObjects.EHPSpanToString(dshLFS.Span)  + ", ";
            // The averaging count is shown only for Measured_rms. Other result types skip straight
            // to the value part.
            if (dshLFS.ResultType == teNBM.Measured_rms)
            {
                sTitle += CDictionary.GetDictionaryEntry("label2DSValuesAvg");
                sTitle += " " + ActualAveragingValue.ToString() + ", ";
            }

            UnitValue = CSharedObjects.UnitConversionEHP(dshLFS.RssRT, dshLFS.Unit, dshLFS.TempUnit);
            sMaxAct = CSharedObjects.TriadValueToString(UnitValue, dshLFS.TempUnit, dshLFS.TempResultsFormat, teNBM.Normal);

            if (dshLFS.FreqMode == teNBM.Narrowband_tuned)
            {
                sTitle += CDictionary.GetDictionaryEntry("ColumnDSValuesHighestPeak");
                sFreq = " " + sMaxAct + " (" +  CSharedObjects.FreqToVariableTriadStringEHP(dshLFS.Span, dshLFS.PeakFreq);
                sFreq += ")";
                sTitle += sFreq;
            }
            else
            {
                sTitle += CDictionary.GetDictionaryEntry("ColumnDSValuesWideband");
                sTitle +=  " " + sMaxAct;
            }
            return sTitle;
        }

        /// <summary>
        /// Returns six cells arranged as three label and value pairs: wideband in 0 and 1, highest
        /// peak in 2 and 3, peak frequency in 4 and 5. RssRT goes into the wideband value for
        /// Narrowband_scan and into the peak value for any other FreqMode, and the other value cell
        /// gets -.
        /// </summary>
        public static String[] GetTableCaptionStringsLFS(CDatasetHeaderLFS dshLFS, Int32 CountSubDSs)
        {
            String sCaption, sUnitStr, sFreq;
            Double UnitValue;


            String[] saValues = new String[6];
            // Both value labels carry the display-unit text from GetUnitString(TempUnit) in
            // brackets.
            sUnitStr = CSharedObjects.GetUnitString(dshLFS.TempUnit);
            sCaption = CDictionary.GetDictionaryEntry("ColumnDSValuesWideband");
            saValues[0] = sCaption + " [" + sUnitStr + "] ";
            sCaption = CDictionary.GetDictionaryEntry("ColumnDSValuesHighestPeak");
            saValues[2] = sCaption + " [" + sUnitStr + "] ";

            UnitValue = CSharedObjects.UnitConversionEHP(dshLFS.RssRT, dshLFS.Unit, dshLFS.TempUnit);
            sFreq = CSharedObjects.TriadValueToString(UnitValue, dshLFS.TempUnit, dshLFS.TempResultsFormat, teNBM.Normal);

            if (dshLFS.FreqMode == teNBM.Narrowband_scan)
            {
                saValues[1] = sFreq;
                saValues[3] = "-";
            }
            else
            {
                saValues[1] = "-";
                saValues[3] = sFreq;
            }

            sCaption = CDictionary.GetDictionaryEntry("ColumnDSValuesPeakFrequency");
            // The frequency unit text depends on the span, so the same PeakFreq may carry
            // different unit labels for different spans.
            String sUnitStrFreq = CSharedObjects.GetUnitStringForFreqEHP(dshLFS.Span);
            saValues[4] = sCaption + " [" + sUnitStrFreq + "]" ;
            saValues[5] = CSharedObjects.FreqToVariableTriadStringEHP(dshLFS.Span, dshLFS.PeakFreq);
                        
            return saValues;
        }



        /// <summary>
        /// Three headings (Index, frequency, value) plus GPS. The value heading depends on
        /// ResultType: Avg, Max or Act, each with the EHP result type in parentheses. Any other
        /// result type gets an empty heading.
        /// </summary>
        public static String[] GetColumnCaptionStringsLFS(CDatasetHeaderLFS dshLFS, Boolean GPSDataVisible)
        {
            Int32 iMax = 3;
            if (GPSDataVisible) iMax += 3;
            String sUnit;
            String[] sCell = new String[iMax];

            iMax = 0;
            teNBM eEHPType = CSharedObjects.GetEHPResultTyp(dshLFS.FieldTyp);
            sUnit = " (" + CDictionary.GetDictionaryEntry(eEHPType.ToString()) + ")";

            sCell[iMax++] = "Index";
            sCell[iMax++] = CDictionary.GetDictionaryEntry("labelFrequency");
            switch (dshLFS.ResultType)
            {
                case teNBM.Measured_rms: sCell[iMax++] = "Avg" + sUnit; break;
                case teNBM.Measured_max: sCell[iMax++] = "Max" + sUnit; break;
                case teNBM.Measured_actual: sCell[iMax++] = "Act" + sUnit; break;
                default: sCell[iMax++] = ""; break;
            }
            if (GPSDataVisible)
            {
                sCell[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLatitude");
                sCell[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLongitude");
                sCell[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesAltitude");
            }
            return sCell;
        }


        /// <summary>
        /// Spectrum bins are equally spaced: bin Index sits at Index * FreqResolution. For example,
        /// bin 40 at resolution 2.5 lies at 100. The product is narrowed to Single before the
        /// inclusive range test.
        /// </summary>
        private static Boolean InsideZoomRangeLFS(Int32 Count, Int32 Index, Double FreqResolution, Single XMin, Single XMax, out Single rdFrequency)
        { // Only used internal for LFS datasets
            rdFrequency = (Single)(Index * FreqResolution);
            if ((rdFrequency < XMin) | (rdFrequency > XMax))
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// LFS status gives one byte per zoomed bin. It walks from bin 0 and checks each Spectrum
        /// value against the fixed EHP ceiling for Unit.
        /// </summary>
        public static String[][] GetColumnValueStringsLFS(CDatasetHeaderLFS dshLFS, List<CSubDataset> SubDatasets, out Byte[][] SignalStauts, Boolean GPSDataVisible)
        {
            Int32 Count = SubDatasets.Count;
            Byte[] ArrCellValues;
            List<Byte[]> lstSignalStatus = new List<Byte[]>(Count);
            Double FrequResolution = dshLFS.FrequResolution;

            Single rFrequency;
            for (Int32 i = 0; i < Count; i++)
            {
                if (InsideZoomRangeLFS(Count, i, FrequResolution, dshLFS.TempXMin, dshLFS.TempXMax, out rFrequency))
                {
                    ArrCellValues = new Byte[1];

                    CSubDatasetLFS subDSLFS = (CSubDatasetLFS)SubDatasets[i];
                    // Spectrum is compared in the stored Unit, the same unit
                    // SignalMaxForValueEHPLimit is selected by.
                    ArrCellValues[0] = SignalStatusForValueEHPLimit(dshLFS.Unit, subDSLFS.Spectrum);


                    lstSignalStatus.Add(ArrCellValues);
                }
            }
            SignalStauts = lstSignalStatus.ToArray();
            return GetColumnValueStringsLFS(dshLFS, SubDatasets, GPSDataVisible);
        }

        /// <summary>
        /// Spectrum rows start at bin FirstValidBinOfSpectrum - 1 and are renumbered from 1. With
        /// FirstValidBinOfSpectrum 3, the loop starts at i = 2 and that row is labelled 2 + 1 - 3 +
        /// 1 = 1. The frequency cell shows the bin frequency from InsideZoomRangeLFS.
        /// </summary>
        public static String[][] GetColumnValueStringsLFS(CDatasetHeaderLFS dshLFS, List<CSubDataset> SubDatasets, Boolean GPSDataVisible)
        {
            Boolean GPSDataFound = false;
            Int32 iMax, Count = SubDatasets.Count;
            String[] ArrCellValues;
            List<String[]> lstArrCellValues = new List<String[]>(Count);
            Double FrequResolution = dshLFS.FrequResolution;
            Single rFrequency;
            Double dValue;

            Int32 iValidSubDs = dshLFS.FirstValidBinOfSpectrum;
            for (Int32 i = iValidSubDs - 1; i < Count; i++)
            {
                if (InsideZoomRangeLFS(Count, i, FrequResolution, dshLFS.TempXMin, dshLFS.TempXMax, out rFrequency))
                {
                    iMax = 3;
                    if (GPSDataVisible) iMax += 3;
                    ArrCellValues = new String[iMax];

                    CSubDatasetLFS subDSLFS = (CSubDatasetLFS)SubDatasets[i];

                    iMax = 0;
                    ArrCellValues[iMax++] = (i + 1 - iValidSubDs + 1).ToString();
                    // rFrequency is formatted against the span, so that the frequency cell uses
                    // the same unit scheme as the caption strings.
                    ArrCellValues[iMax++] = CSharedObjects.FreqToVariableTriadStringEHP(dshLFS.Span, rFrequency);
                    dValue = CSharedObjects.UnitConversionEHP(subDSLFS.Spectrum, dshLFS.Unit, dshLFS.TempUnit);
                    ArrCellValues[iMax++] = CSharedObjects.TriadValueToString(dValue, dshLFS.TempUnit, dshLFS.TempResultsFormat, teNBM.Normal);
                    if (GPSDataVisible)
                    {
                        // GPS belongs to the header here. Only the first emitted row carries it,
                        // and later rows get empty strings.
                        if (!GPSDataFound)
                        {
                            GPSDataFound = true;
                            ArrCellValues[iMax++] = CSharedObjects.LatitudeValueToString(dshLFS.GPSLatitude, CApplicationSettings.GPSFormat);
                            ArrCellValues[iMax++] = CSharedObjects.LongitudeValueToString(dshLFS.GPSLongitude, CApplicationSettings.GPSFormat);
                            ArrCellValues[iMax++] = CSharedObjects.GPSAltitudeToString(dshLFS.GPSAltitude, CApplicationSettings.GPSAltitudeUnit);
                        }
                        else
                        {
                            ArrCellValues[iMax++] = String.Empty;
                            ArrCellValues[iMax++] = String.Empty;
                            ArrCellValues[iMax++] = String.Empty;
                        }
                    }
                    lstArrCellValues.Add(ArrCellValues);
                }

            }
            return lstArrCellValues.ToArray();
        }
        #endregion -------------- LFS Methods ------------


        #region -------------- LFST Methods ------------
        /// <summary>
        /// Same structure as the LFS title, with the standard name quoted after the title. RssRT is
        /// formatted directly with TempUnit, without a UnitConversionEHP step.
        /// </summary>
        public static String GetTableCaptionLFST(CDatasetHeaderLFST dshLFST, Int32 CountSubDSs)
        {
            String sTitle, sMaxAct, sFreq;

            Int32 ActualAveragingValue = dshLFST.AvgSamples;
            sTitle = CDictionary.GetDictionaryEntry("label1DSValuesLFST");
            sTitle += " \"" + dshLFST.StandardName + "\"";
            sTitle += ": " + CDictionary.GetDictionaryEntry("ColumnDSValuesSpan") + " " + CSharedObjects.EHPSpanToString(dshLFST.Span) + ", ";
            if (dshLFST.ResultType == teNBM.Measured_rms)
            {
                sTitle += CDictionary.GetDictionaryEntry("label2DSValuesAvg");
                sTitle += " " + ActualAveragingValue.ToString() + ", ";
            }

            sMaxAct = CSharedObjects.TriadValueToString(dshLFST.RssRT, dshLFST.TempUnit, dshLFST.TempResultsFormat, teNBM.Normal);

            if (dshLFST.FreqMode == teNBM.Narrowband_tuned)
            {
                sTitle += CDictionary.GetDictionaryEntry("ColumnDSValuesHighestPeak");
                sFreq = " " + sMaxAct + " (" + CSharedObjects.FreqToVariableTriadStringEHP(dshLFST.Span, dshLFST.PeakFreq);
                sFreq += ")";
                sTitle += sFreq;
            }
            else
            {
                sTitle += CDictionary.GetDictionaryEntry("ColumnDSValuesWideband");
                sTitle += " " + sMaxAct;
            }

            return sTitle;
        }

        /// <summary>
        /// Same six-cell label and value layout as GetTableCaptionStringsLFS, built from the LFST
        /// header, with RssRT converted with UnitConversionEHP.
        /// </summary>
        public static String[] GetTableCaptionStringsLFST(CDatasetHeaderLFST dshLFST, Int32 CountSubDSs)
        {
            String sCaption, sUnitStr, sFreq;
            Double UnitValue;


            String[] saValues = new String[6];
            sUnitStr = CSharedObjects.GetUnitString(dshLFST.TempUnit);
            sCaption = CDictionary.GetDictionaryEntry("ColumnDSValuesWideband");
            saValues[0] = sCaption + " [" + sUnitStr + "] ";
            sCaption = CDictionary.GetDictionaryEntry("ColumnDSValuesHighestPeak");
            saValues[2] = sCaption + " [" + sUnitStr + "] ";

            UnitValue = CSharedObjects.UnitConversionEHP(dshLFST.RssRT, dshLFST.Unit, dshLFST.TempUnit);
            sFreq = CSharedObjects.TriadValueToString(UnitValue, dshLFST.TempUnit, dshLFST.TempResultsFormat, teNBM.Normal);

            if (dshLFST.FreqMode == teNBM.Narrowband_scan)
            {
                saValues[1] = sFreq;
                saValues[3] = "-";
            }
            else
            {
                saValues[1] = "-";
                saValues[3] = sFreq;
            }

            sCaption = CDictionary.GetDictionaryEntry("ColumnDSValuesPeakFrequency");
            String sUnitStrFreq = CSharedObjects.GetUnitStringForFreqEHP(dshLFST.Span);
            saValues[4] = sCaption + " [" + sUnitStrFreq + "]";
            saValues[5] = CSharedObjects.FreqToVariableTriadStringEHP(dshLFST.Span, dshLFST.PeakFreq);

            return saValues;
        }

        /// <summary>
        /// Same headings as GetColumnCaptionStringsLFS, with the value heading taken from the LFST
        /// result type.
        /// </summary>
        public static String[] GetColumnCaptionStringsLFST(CDatasetHeaderLFST dshLFST, Boolean GPSDataVisible)
        {
            Int32 iMax = 3;
            if (GPSDataVisible) iMax += 3;
            String sUnit;
            String[] sCell = new String[iMax];

            iMax = 0;
            teNBM eEHPType = CSharedObjects.GetEHPResultTyp(dshLFST.FieldTyp);
            sUnit = " (" + CDictionary.GetDictionaryEntry(eEHPType.ToString()) + ")";

            sCell[iMax++] = "Index";
            sCell[iMax++] = CDictionary.GetDictionaryEntry("labelFrequency");
            switch (dshLFST.ResultType)
            {
                case teNBM.Measured_rms: sCell[iMax++] = "Avg" + sUnit; break;
                case teNBM.Measured_max: sCell[iMax++] = "Max" + sUnit; break;
                case teNBM.Measured_actual: sCell[iMax++] = "Act" + sUnit; break;
                default: sCell[iMax++] = ""; break;
            }

            if (GPSDataVisible)
            {
                sCell[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLatitude");
                sCell[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLongitude");
                sCell[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesAltitude");
            }
            return sCell;
        }

        /// <summary>
        /// LFST status walks from bin 0 with the LFS zoom helper and checks each Spectrum value
        /// against the fixed EHP ceiling for Unit.
        /// </summary>
        public static String[][] GetColumnValueStringsLFST(CDatasetHeaderLFST dshLFST, List<CSubDataset> SubDatasets, out Byte[][] SignalStauts, Boolean GPSDataVisible)
        {
            Int32 Count = SubDatasets.Count;
            Byte[] ArrCellValues;
            List<Byte[]> lstSignalStatus = new List<Byte[]>(Count);
            Double FrequResolution = dshLFST.FrequResolution;

            Single rFrequency;
            for (Int32 i = 0; i < Count; i++)
            {
                if (InsideZoomRangeLFS(Count, i, FrequResolution, dshLFST.TempXMin, dshLFST.TempXMax, out rFrequency))
                {
                    ArrCellValues = new Byte[1];

                    CSubDatasetLFST subDSLFST = (CSubDatasetLFST)SubDatasets[i];
                    ArrCellValues[0] = SignalStatusForValueEHPLimit(dshLFST.Unit, subDSLFST.Spectrum);

                    lstSignalStatus.Add(ArrCellValues);
                }
            }
            SignalStauts = lstSignalStatus.ToArray();
            return GetColumnValueStringsLFST(dshLFST, SubDatasets, GPSDataVisible);
        }

        /// <summary>
        /// Same bin walk, renumbering and first-row-only header GPS as GetColumnValueStringsLFS.
        /// Spectrum values are formatted with TempUnit directly.
        /// </summary>
        public static String[][] GetColumnValueStringsLFST(CDatasetHeaderLFST dshLFST, List<CSubDataset> SubDatasets, Boolean GPSDataVisible)
        {
            Boolean GPSDataFound = false;
            Int32 iMax, Count = SubDatasets.Count;
            String[] sRow;
            List<String[]> lstArrCellValues = new List<String[]>(Count);
            Double FrequResolution = dshLFST.FrequResolution;
            Single rFrequency;

            Int32 iValidSubDs = dshLFST.FirstValidBinOfSpectrum;
            for (Int32 i = iValidSubDs - 1; i < Count; i++)
            {
                if (InsideZoomRangeLFS(Count, i, FrequResolution, dshLFST.TempXMin, dshLFST.TempXMax, out rFrequency))
                {
                    iMax = 4;
                    if (GPSDataVisible) iMax += 3;
                    sRow = new String[iMax];

                    CSubDatasetLFST subDSLFST = (CSubDatasetLFST)SubDatasets[i];

                    iMax = 0;
                    // For example, with FirstValidBinOfSpectrum 1 the loop starts at i = 0, and
                    // that row is labelled 1.
                    sRow[iMax++] = (i + 1 - iValidSubDs + 1).ToString();
                    sRow[iMax++] = CSharedObjects.FreqToVariableTriadStringEHP(dshLFST.Span, rFrequency);
                    sRow[iMax++] = CSharedObjects.TriadValueToString(subDSLFST.Spectrum, dshLFST.TempUnit, dshLFST.TempResultsFormat, teNBM.Normal);
                    if (GPSDataVisible)
                    {
                        if (!GPSDataFound)
                        {
                            GPSDataFound = true;
                            sRow[iMax++] = CSharedObjects.LatitudeValueToString(dshLFST.GPSLatitude, CApplicationSettings.GPSFormat);
                            sRow[iMax++] = CSharedObjects.LongitudeValueToString(dshLFST.GPSLongitude, CApplicationSettings.GPSFormat);
                            sRow[iMax++] = CSharedObjects.GPSAltitudeToString(dshLFST.GPSAltitude, CApplicationSettings.GPSAltitudeUnit);
                        }
                        else
                        {
                            sRow[iMax++] = String.Empty;
                            sRow[iMax++] = String.Empty;
                            sRow[iMax++] = String.Empty;
                        }
                    }
                    lstArrCellValues.Add(sRow);
                }
            }
            return lstArrCellValues.ToArray();
        }
        #endregion -------------- LFST Methods ------------

        #region-------------- LFT Methods ------------

        /// <summary>
        /// Timer-style caption with a sixth placeholder for the span. Actual_value appends a median
        /// line from GetTableCaptionLFT_StringMedianVal. The two post-averaging modes append the
        /// post-averaging label with their own duration, TempPostAvgRmsTime or TempPostAvgMeanTime.
        /// At most one branch runs because each tests a different TempGraphResultsDisplay value.
        /// </summary>
        public static String GetTableCaptionLFT(CDatasetHeaderLFT dshLFT, Int32 CountSubDSs)
        {
            // For example, 60 samples at a 5 s interval give 300 s, shown as 0 h 5 min 0 s.
            TimeSpan ts = TimeSpan.FromSeconds(CountSubDSs * dshLFT.TimerInterval);
            Int32 Hours = ts.Days * 24 + ts.Hours;
            String GridCaption = CDictionary.GetDictionaryEntry("label1DSValuesLFT");
            GridCaption = GridCaption.Replace("$01$", dshLFT.StoringDateTime.ToString(CApplicationSettings.TimeFormat, CSharedObjects.DateTimeFormatInfo));
            GridCaption = GridCaption.Replace("$02$", Hours.ToString());
            GridCaption = GridCaption.Replace("$03$", ts.Minutes.ToString());
            GridCaption = GridCaption.Replace("$04$", ts.Seconds.ToString());
            GridCaption = GridCaption.Replace("$05$", dshLFT.TimerInterval.ToString());
            GridCaption = GridCaption.Replace("$06$", CSharedObjects.EHPSpanToString(dshLFT.Span) );

            if (dshLFT.TempGraphResultsDisplay == teNBM.Actual_value)
            {
                GridCaption += ", ";
                GridCaption += CDictionary.GetDictionaryEntry("label2DSValuesLFT");
                GridCaption += " ";
                String sMedian = GetTableCaptionLFT_StringMedianVal(dshLFT);
                GridCaption += sMedian;
            }

            if (dshLFT.TempGraphResultsDisplay == teNBM.Post_Averaging)
            {
                // For example, 90 s gives 01 minutes and 30 seconds. The placeholders are replaced
                // only after the base template has been filled.
                Int32 Minutes = dshLFT.TempPostAvgRmsTime / 60;
                Int32 Seconds = dshLFT.TempPostAvgRmsTime - (Minutes * 60);
                GridCaption += "\n" + CDictionary.GetDictionaryEntry("labelDSPostAvg");
                GridCaption = GridCaption.Replace("$01$", Minutes.ToString("00"));
                GridCaption = GridCaption.Replace("$02$", Seconds.ToString("00"));
            }
            if (dshLFT.TempGraphResultsDisplay == teNBM.Post_Averaging_Mean)
            {
                Int32 Minutes = dshLFT.TempPostAvgMeanTime / 60;
                Int32 Seconds = dshLFT.TempPostAvgMeanTime - (Minutes * 60);
                GridCaption += "\n" + CDictionary.GetDictionaryEntry("labelDSPostAvg");
                GridCaption = GridCaption.Replace("$01$", Minutes.ToString("00"));
                GridCaption = GridCaption.Replace("$02$", Seconds.ToString("00"));
            }
            return GridCaption;
        }

        /// <summary>
        /// TempActMedianValue is held in Unit. It is converted with UnitConversionEHP and formatted
        /// with TriadValueGraphToString, which takes no polarity argument.
        /// </summary>
        public static String GetTableCaptionLFT_StringMedianVal(CDatasetHeaderLFT dshLFT)
        {
            Double UnitValue = CSharedObjects.UnitConversionEHP(dshLFT.TempActMedianValue, dshLFT.Unit, dshLFT.TempUnit);
            return CSharedObjects.TriadValueGraphToString(UnitValue, dshLFT.TempUnit, dshLFT.TempResultsFormat);
        }

        /// <summary>
        /// Four headings: Index, date/time, a value heading named after TempGraphResultsDisplay,
        /// and frequency, plus GPS. Any mode other than the two post-averaging ones is headed Act.
        /// </summary>
        public static String[] GetColumnCaptionStringsLFT(CDatasetHeaderLFT dshLFT, Boolean GPSDataVisible)
        {
            Int32 iMax = 4;
            if (GPSDataVisible) iMax += 3;
            String sUnit;
            String[] sCell = new String[iMax];

            iMax = 0;
            teNBM eEHPType = CSharedObjects.GetEHPResultTyp(dshLFT.FieldTyp);
            sUnit = " (" + CDictionary.GetDictionaryEntry(eEHPType.ToString()) + ")";

            sCell[iMax++] = "Index";
            sCell[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesDateTime");
            switch (dshLFT.TempGraphResultsDisplay)
            {
                case teNBM.Post_Averaging: sCell[iMax++] = "Post-Avg RMS" + sUnit; break;
                case teNBM.Post_Averaging_Mean: sCell[iMax++] = "Post-Avg MEAN" + sUnit; break;
                case teNBM.Actual_value: sCell[iMax++] = "Act" + sUnit; break;
                default: sCell[iMax++] = "Act" + sUnit; break;
            }
            sCell[iMax++] = CDictionary.GetDictionaryEntry("labelFrequency");
            if (GPSDataVisible)
            {
                sCell[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLatitude");
                sCell[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLongitude");
                sCell[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesAltitude");
            }
            return sCell;
        }


        /// <summary>
        /// LFT status gives one byte per zoomed timer row, in list order. Depending on mode, it
        /// compares TempPostAvgRmsValues[i], TempPostAvgMeanValues[i] or the subdataset Rss with
        /// the fixed EHP ceiling for Unit. The subdataset cast runs in every mode, so each zoomed
        /// element must be a CSubDatasetLFT.
        /// </summary>
        public static String[][] GetColumnValueStringsLFT(CDatasetHeaderLFT dshLFT, List<CSubDataset> SubDatasets, out Byte[][] SignalStauts, Boolean GPSDataVisible)
        {
            Boolean IsPostAvgRmsResults = (dshLFT.TempGraphResultsDisplay == teNBM.Post_Averaging);
            Boolean IsPostAvgMeanResults = (dshLFT.TempGraphResultsDisplay == teNBM.Post_Averaging_Mean);
            Int32 Count = SubDatasets.Count;

            Byte[] ArrCellValues;
            List<Byte[]> lstSignalStatus = new List<Byte[]>(Count);

            Double EmaxAinUserUnit = SignalMaxForValueEHPLimit(dshLFT.Unit); ;

            Single rTime;
            for (Int32 i = 0; i < Count; i++)
            {
                if (InsideZoomRangeTIM(Count, i, dshLFT.TimerInterval, dshLFT.TempXMin, dshLFT.TempXMax, out rTime))
                {
                    ArrCellValues = new Byte[1];

                    CSubDatasetLFT subDSLFT = (CSubDatasetLFT)SubDatasets[i];
                    // The mode decides which array is read. Both post-averaging arrays are indexed
                    // by list position and must cover every zoomed row.
                    if (IsPostAvgRmsResults)
                    {
                        if (dshLFT.TempPostAvgRmsValues[i] > EmaxAinUserUnit) ArrCellValues[0] = SignalOD;
                    }
                    else if (IsPostAvgMeanResults)
                    {
                        if (dshLFT.TempPostAvgMeanValues[i] > EmaxAinUserUnit) ArrCellValues[0] = SignalOD;
                    }
                    else if (subDSLFT.Rss > EmaxAinUserUnit) ArrCellValues[0] = SignalOD;

                    lstSignalStatus.Add(ArrCellValues);
                }
            }
            SignalStauts = lstSignalStatus.ToArray();
            return GetColumnValueStringsLFT(dshLFT, SubDatasets, GPSDataVisible);
        }

        /// <summary>
        /// LFT rows reuse the timer zoom helper, so row i is timed at (i + 1) * TimerInterval
        /// seconds after StoringDateTime. The value cell is the post-averaged RMS, the
        /// post-averaged mean or the raw Rss, each converted from Unit to TempUnit. The frequency
        /// cell shows the peak frequency unless FreqMode is Narrowband_scan, where it shows the
        /// wideband label.
        /// </summary>
        public static String[][] GetColumnValueStringsLFT(CDatasetHeaderLFT dshLFT, List<CSubDataset> SubDatasets, Boolean GPSDataVisible)
        {
            Boolean IsPostAvgRmsResults = (dshLFT.TempGraphResultsDisplay == teNBM.Post_Averaging);
            Boolean IsPostAvgMeanResults = (dshLFT.TempGraphResultsDisplay == teNBM.Post_Averaging_Mean);
            Int32 iMax, Count = SubDatasets.Count;

            double UnitValue;
            String[] ArrCellValues;
            List<String[]> lstArrCellValues = new List<String[]>(Count);

            Single rTime;
            for (Int32 i = 0; i < Count; i++)
            {
                if (InsideZoomRangeTIM(Count, i, dshLFT.TimerInterval, dshLFT.TempXMin, dshLFT.TempXMax, out rTime))
                {
                    iMax = 4;
                    if (GPSDataVisible) iMax += 3;
                    ArrCellValues = new String[iMax];

                    CSubDatasetLFT subDSLFT = (CSubDatasetLFT)SubDatasets[i];

                    iMax = 0;
                    ArrCellValues[iMax++] = (i + 1).ToString();
                    DateTime dtTime = dshLFT.StoringDateTime.AddSeconds(rTime);
                    ArrCellValues[iMax++] = dtTime.ToString(CApplicationSettings.DateAndTimeFormat, CSharedObjects.DateTimeFormatInfo);
                    if (IsPostAvgRmsResults)
                    {
                        UnitValue = CSharedObjects.UnitConversionEHP(dshLFT.TempPostAvgRmsValues[i], dshLFT.Unit, dshLFT.TempUnit);
                    }
                    else if (IsPostAvgMeanResults)
                    {
                        UnitValue = CSharedObjects.UnitConversionEHP(dshLFT.TempPostAvgMeanValues[i], dshLFT.Unit, dshLFT.TempUnit);
                    }
                    else
                    {
                        UnitValue = CSharedObjects.UnitConversionEHP(subDSLFT.Rss, dshLFT.Unit, dshLFT.TempUnit);
                    }
                    ArrCellValues[iMax++] = CSharedObjects.TriadValueToString(UnitValue, dshLFT.TempUnit, dshLFT.TempResultsFormat, teNBM.Normal);
                    if (dshLFT.FreqMode != teNBM.Narrowband_scan)
                    {
                        ArrCellValues[iMax++] = CSharedObjects.FreqToVariableTriadStringEHP(dshLFT.Span, subDSLFT.PeakFreq);
                    }
                    else 
                    {
                        ArrCellValues[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesWideband");
                    }
                   
                    if (GPSDataVisible)
                    {
                        // iMax is 4 at this point, so iMax - 2 is the value cell. If that text is
                        // --, all three GPS cells become --.
                        if (String.Compare(ArrCellValues[iMax-2], "--") == 0)
                        {
                            // C# evaluates the three index expressions left to right before
                            // assigning, so cells 4, 5 and 6 are each set to --.
                            ArrCellValues[iMax++] = ArrCellValues[iMax++] = ArrCellValues[iMax++] = "--";
                        }
                        else
                        {
                            ArrCellValues[iMax++] = CSharedObjects.LatitudeValueToString(subDSLFT.GPSLatitude, CApplicationSettings.GPSFormat);
                            ArrCellValues[iMax++] = CSharedObjects.LongitudeValueToString(subDSLFT.GPSLongitude, CApplicationSettings.GPSFormat);
                            ArrCellValues[iMax++] = CSharedObjects.GPSAltitudeToString(subDSLFT.GPSAltitude, CApplicationSettings.GPSAltitudeUnit);
                        }
                    }
                    lstArrCellValues.Add(ArrCellValues);
                }
            }
            return lstArrCellValues.ToArray();
        }

        #endregion--------------  LFT Methods ------------


        #region -------------- WPV Methods ------------

        /// <summary>
        /// Fills the labelDSValuesWPV template: $01$ gets the quoted standard name, $02$ the
        /// dictionary text of the EHP result type derived from FieldTyp, and $03$ the field type
        /// string from EHPFieldTypToString.
        /// </summary>
        public static String GetTableCaptionWPV(CDatasetHeaderWPV dshWPV)
        {
            teNBM eEHPType;
            String Unit = "\"" + dshWPV.StandardName + "\"";
            String GridCaption = CDictionary.GetDictionaryEntry("labelDSValuesWPV").Replace("$01$", Unit);

            eEHPType = CSharedObjects.GetEHPResultTyp(dshWPV.FieldTyp);
            return GridCaption.Replace("$02$", CDictionary.GetDictionaryEntry(eEHPType.ToString())).Replace("$03$", CSharedObjects.EHPFieldTypToString(dshWPV.FieldTyp));
        }

        /// <summary>
        /// Same template and the same three replacements as GetTableCaptionWPV, taken from the WPH
        /// header.
        /// </summary>
        public static String GetTableCaptionWPH(CDatasetHeaderWPH dshWPH, Int32 CountSubDSs)
        {
            teNBM eEHPType;

            String Unit = "\"" + dshWPH.StandardName + "\"";
            String GridCaption = CDictionary.GetDictionaryEntry("labelDSValuesWPV").Replace("$01$", Unit);

            eEHPType = CSharedObjects.GetEHPResultTyp(dshWPH.FieldTyp);
            return GridCaption.Replace("$02$", CDictionary.GetDictionaryEntry(eEHPType.ToString())).Replace("$03$", CSharedObjects.EHPFieldTypToString(dshWPH.FieldTyp));
        }

        public static String[] GetColumnCaptionStringsWPV(CDatasetHeaderWPV dshWPV)
        {
            return GetColumnCaptionStringsWPV(dshWPV, false);
        }

        /// <summary>
        /// Headings: type-of-result, date/time, the result-type label and a notice column, plus
        /// GPS. That is 4 or 7 cells.
        /// </summary>
        public static String[] GetColumnCaptionStringsWPV(CDatasetHeaderWPV dshWPV, Boolean GPSDataVisible)
        {
            String[] sCell;
            if (GPSDataVisible) sCell = new String[7];
            else sCell = new String[4];

            sCell[0] = CDictionary.GetDictionaryEntry("ColumnDSValuesTypeOfResult");
            sCell[1] = CDictionary.GetDictionaryEntry("ColumnDSValuesDateTime");
            sCell[2] = CDictionary.GetDictionaryEntry(dshWPV.ResultType.ToString());
            sCell[3] = CDictionary.GetDictionaryEntry("ColumnDSValuesNotice");
            if (GPSDataVisible)
            {
                sCell[4] = CDictionary.GetDictionaryEntry("ColumnDSValuesLatitude");
                sCell[5] = CDictionary.GetDictionaryEntry("ColumnDSValuesLongitude");
                sCell[6] = CDictionary.GetDictionaryEntry("ColumnDSValuesAltitude");
            }
            return sCell;
        }

        public static String[][] GetColumnValueStringsWPV(CDatasetHeaderWPV dshWPV)
        {
            return GetColumnValueStringsWPV(dshWPV, false);
        }

        /// <summary>
        /// WPV status has two single-byte rows. Only row 0 is computed, from RssRT against the
        /// fixed EHP ceiling for Unit. Row 1 keeps its default of 0.
        /// </summary>
        public static String[][] GetColumnValueStringsWPV(CDatasetHeaderWPV dshWPV, out Byte[][] SignalStatus)
        {
            SignalStatus = new Byte[][] { new Byte[1], new Byte[1] };

            SignalStatus[0][0] = SignalStatusForValueEHPLimit(dshWPV.Unit, dshWPV.RssRT);

            return GetColumnValueStringsWPV(dshWPV, false);
        }

        /// <summary>
        /// Builds a single row: the W-Peak label with the EHP result type, the storing time, RssRT
        /// formatted in TempUnit, and a notice. The notice is looked up by enum name from
        /// OverdrivenMax for Measured_max results and from OverdrivenAct for every other result
        /// type.
        /// </summary>
        public static String[][] GetColumnValueStringsWPV(CDatasetHeaderWPV dshWPV, Boolean GPSDataVisible)
        {
            String[][] sCells;
            if (GPSDataVisible) sCells = new String[][] { new String[7] };
            else sCells = new String[][] { new String[4] };
            teNBM eEHPType = CSharedObjects.GetEHPResultTyp(dshWPV.FieldTyp);
            sCells[0][0] = CDictionary.GetDictionaryEntry("labelW-Peak") + " (" + CDictionary.GetDictionaryEntry(eEHPType.ToString()) + ")";
            sCells[0][1] = dshWPV.StoringDateTime.ToString(CApplicationSettings.DateAndTimeFormat, CSharedObjects.DateTimeFormatInfo);
            sCells[0][2] = CSharedObjects.TriadValueToString(dshWPV.RssRT, dshWPV.TempUnit, dshWPV.TempResultsFormat, teNBM.Normal);
            teNBM eOverdriven;
            // The notice follows the same reading the value cell stands for: the maximum flag only
            // when the result type is Measured_max.
            if (dshWPV.ResultType == teNBM.Measured_max)
            {
                eOverdriven = dshWPV.OverdrivenMax;
            }
            else
            {
                eOverdriven = dshWPV.OverdrivenAct;
            }
            sCells[0][3] = CDictionary.GetDictionaryEntry(eOverdriven.ToString());
            if (GPSDataVisible)
            {
                sCells[0][4] = CSharedObjects.LatitudeValueToString(dshWPV.GPSLatitude, CApplicationSettings.GPSFormat);
                sCells[0][5] = CSharedObjects.LongitudeValueToString(dshWPV.GPSLongitude, CApplicationSettings.GPSFormat);
                sCells[0][6] = CSharedObjects.GPSAltitudeToString(dshWPV.GPSAltitude, CApplicationSettings.GPSAltitudeUnit);
            }
            return sCells;
        }



        /// <summary>
        /// Four headings: Index, date/time, the W-Peak value with its result type in parentheses,
        /// and the notice, plus GPS.
        /// </summary>
        public static String[] GetColumnCaptionStringsWPH(CDatasetHeaderWPH dshWPH, Boolean GPSDataVisible)
        {

            Int32 iMax = 4;
            if (GPSDataVisible) iMax += 3;
            teNBM eEHPType;
            String[] sCell = new String[iMax];

            iMax = 0;
            eEHPType = CSharedObjects.GetEHPResultTyp(dshWPH.FieldTyp);

            sCell[iMax++] = "Index";
            sCell[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesDateTime");
            sCell[iMax++] = CDictionary.GetDictionaryEntry("labelW-Peak") + " (" + CDictionary.GetDictionaryEntry(eEHPType.ToString()) + ")";
            sCell[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesNotice");
            if (GPSDataVisible)
            {
                sCell[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLatitude");
                sCell[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLongitude");
                sCell[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesAltitude");
            }
            return sCell;
        }

        /// <summary>
        /// WPH status uses the HST zoom helper and reversed indexing, so status row n lines up with
        /// string row n. Each byte compares the subdataset's RssMax with the fixed EHP ceiling for
        /// Unit.
        /// </summary>
        public static String[][] GetColumnValueStringsWPH(CDatasetHeaderWPH dshWPH, List<CSubDataset> SubDatasets, out Byte[][] SignalStauts, Boolean GPSDataVisible, Boolean SubGPSDataAvailableWPH2)
        {
            Int32 Count = SubDatasets.Count;

            Byte[] ArrCellValues;
            List<Byte[]> lstSignalStatus = new List<Byte[]>(Count);
            Double Interval = dshWPH.Interval;
            Double Duration = dshWPH.GetDuration(Count);

            Double dTimeinSekundsFromBeginOfDataset;
            for (Int32 i = 0; i < Count; i++)
            {
                if (InsideZoomRangeHST(Count, i, Interval, Duration, dshWPH.TempXMin, dshWPH.TempXMax, out dTimeinSekundsFromBeginOfDataset))
                {
                    ArrCellValues = new Byte[1];

                    CSubDatasetWPH subDSWPH = (CSubDatasetWPH)SubDatasets[Count - i - 1];
                    ArrCellValues[0] = SignalStatusForValueEHPLimit(dshWPH.Unit, subDSWPH.RssMax);

                    lstSignalStatus.Add(ArrCellValues);
                }
            }
            SignalStauts = lstSignalStatus.ToArray();
            return GetColumnValueStringsWPH(dshWPH, SubDatasets, GPSDataVisible, SubGPSDataAvailableWPH2);
        }

        /// <summary>
        /// Builds rows as in HST: reversed order, label Count - i, and the time offset truncated to
        /// whole seconds. When SubGPSDataAvailableWPH2 and GPSDataVisible are both set,
        /// GPSDataFound stays false, so each row shows its subdataset's own position. When only
        /// GPSDataVisible is set, the header position appears in the first emitted row and later
        /// rows are blank.
        /// </summary>
        public static String[][] GetColumnValueStringsWPH(CDatasetHeaderWPH dshWPH, List<CSubDataset> SubDatasets, Boolean GPSDataVisible, Boolean SubGPSDataAvailableWPH2)
        {
            Boolean GPSDataFound = false;
            Int32 iMax, Count = SubDatasets.Count;

            Double UnitValue;
            CSubDatasetWPH subDSWPH;
            DateTime dtDate;
            String[] ArrCellValues;
            List<String[]> lstArrCellValues = new List<String[]>(Count);
            Double Interval = dshWPH.Interval;
            Double Duration = dshWPH.GetDuration(Count);

            Double dTimeinSekundsFromBeginOfDataset;
            for (Int32 i = 0; i < Count; i++)
            {
                if (InsideZoomRangeHST(Count, i, Interval, Duration, dshWPH.TempXMin, dshWPH.TempXMax, out dTimeinSekundsFromBeginOfDataset))
                {
                    iMax = 4;
                    if (GPSDataVisible) iMax += 3;
                    ArrCellValues = new String[iMax];
                    subDSWPH = (CSubDatasetWPH)SubDatasets[Count - i - 1];

                    iMax = 0;
                    ArrCellValues[iMax++] = (Count - i).ToString();
                    dtDate = dshWPH.StoringDateTime.AddSeconds((Int32)(dTimeinSekundsFromBeginOfDataset));
                    ArrCellValues[iMax++] = dtDate.ToString(CApplicationSettings.DateAndTimeFormat, CSharedObjects.DateTimeFormatInfo);
                    // RssMax is formatted as stored, in TempUnit, without a UnitConversion step.
                    UnitValue = subDSWPH.RssMax;
                    ArrCellValues[iMax++] = CSharedObjects.TriadValueToString(UnitValue, dshWPH.TempUnit, dshWPH.TempResultsFormat, teNBM.Normal);
                    // The notice is the dictionary text keyed by the subdataset's OverdrivenMax
                    // enum name, paired with the RssMax value beside it.
                    ArrCellValues[iMax++] = CDictionary.GetDictionaryEntry(subDSWPH.OverdrivenMax.ToString());
                    if ((SubGPSDataAvailableWPH2) & (GPSDataVisible))
                    {
                        if (!GPSDataFound)
                        {
                            ArrCellValues[iMax++] = CSharedObjects.LatitudeValueToString(subDSWPH.GPSLatitude, CApplicationSettings.GPSFormat);
                            ArrCellValues[iMax++] = CSharedObjects.LongitudeValueToString(subDSWPH.GPSLongitude, CApplicationSettings.GPSFormat);
                            ArrCellValues[iMax++] = CSharedObjects.GPSAltitudeToString(subDSWPH.GPSAltitude, CApplicationSettings.GPSAltitudeUnit);
                        }
                        else
                        {
                            ArrCellValues[iMax++] = String.Empty;
                            ArrCellValues[iMax++] = String.Empty;
                            ArrCellValues[iMax++] = String.Empty;
                        }
                    }
                    else
                    {
                        if (GPSDataVisible)
                        {
                            if (!GPSDataFound)
                            {
                                GPSDataFound = true;
                                ArrCellValues[iMax++] = CSharedObjects.LatitudeValueToString(dshWPH.GPSLatitude, CApplicationSettings.GPSFormat);
                                ArrCellValues[iMax++] = CSharedObjects.LongitudeValueToString(dshWPH.GPSLongitude, CApplicationSettings.GPSFormat);
                                ArrCellValues[iMax++] = CSharedObjects.GPSAltitudeToString(dshWPH.GPSAltitude, CApplicationSettings.GPSAltitudeUnit);
                            }
                            else
                            {
                                ArrCellValues[iMax++] = String.Empty;
                                ArrCellValues[iMax++] = String.Empty;
                                ArrCellValues[iMax++] = String.Empty;
                            }
                        }
                    }
                    lstArrCellValues.Add(ArrCellValues);
                }
            }
            return lstArrCellValues.ToArray();
        }

        #endregion -------------- WPV Methods ------------

        #region -------------- HP01 Generic Methods ------------
         
        /// <summary>
        /// Per-range ceilings for HP01-type readings. The DC3 and DCT callers pass the measurement
        /// range stored beside each value, not a display unit. Any range not listed returns 0, so
        /// every positive reading in it is flagged.
        /// </summary>
        public static Double SignalMaxForValueHP01Limit(teNBM Unit)
        {
            switch (Unit)
            {
                case teNBM.Volt_Pr_MeterSquare_With_HF1:
                    return 20000;

                case teNBM.Volt_Pr_Meter_With_HF1:
                    return 20;

                case teNBM.A2_Pr_Meter4_With_HF1:
                    return 200000;

                case teNBM.Amps_Pr_Meter_With_HF1:
                    return 200;

                default:
                    break;
            }
            return 0;
        }

        /// <summary>
        /// Flags strictly above the ceiling. For example, 20 with Volt_Pr_Meter_With_HF1 gives 0,
        /// and 20.5 gives SignalOD.
        /// </summary>
        public static Byte SignalStatusForValueHP01Limit(teNBM Unit, double dVal)
        {
            Double EmaxAinUserUnit = SignalMaxForValueHP01Limit(Unit);

            if (dVal > EmaxAinUserUnit) return SignalOD;
            return 0;
        }

        #endregion -------------- HP01 Generic Methods ------------


        #region -------------- HP01 DC Methods ------------

        /// <summary>
        /// Reads SubDatasets[0], so an empty list throws ArgumentOutOfRangeException. Returns seven
        /// cells: the type-of-result label; the result heading by ResultType, with Average getting
        /// (Lin) for a Linear span and (RMS) otherwise; the four Actual X, Y, Z and RSS headings;
        /// and the span heading. Each value heading ends with a bracketed unit string.
        /// </summary>
        public static String[] GetTableCaptionStringsDC3(CDatasetHeaderDC3 dshDC3, List<CSubDataset> SubDatasets)
        {
            String sCaption, sUnitStr;
            String[] saValues = new String[7];

            teNBM eResult;
            CSubDatasetDC3 SubDSDC3;

            saValues[0] = CDictionary.GetDictionaryEntry("ColumnDSValuesTypeOfResult");
            SubDSDC3 = (CSubDatasetDC3)(SubDatasets[0]);
            // An unknown ResultType gets the placeholder text XXX and uses the max-hold range of
            // the first subdataset.
            switch (dshDC3.ResultType)
            {
                case teNBM.Measured_actual: // Normal
                    sCaption = "Actual";
                    eResult = SubDSDC3.MeasRangeTotalAct;
                    break;

                case teNBM.Measured_rms: // Average
                    sCaption = "Average";
                    eResult = SubDSDC3.MeasRangeTotalRT;
                    if (dshDC3.Span == teNBM.Linear)
                    {
                        sCaption += " (Lin)";
                    }
                    else
                    {
                        sCaption += " (RMS)";
                    }
                    break;

                case teNBM.Measured_max:
                    sCaption = "Max Hold";
                    eResult = SubDSDC3.MeasRangeTotalMax;
                    break;
                default:
                    sCaption = "XXX";
                    eResult = SubDSDC3.MeasRangeTotalMax;
                    break;
            }
            CSharedObjects.UnitConversionHP01(0.0, eResult, dshDC3.TempUnit);
            sUnitStr = CSharedObjects.GetUnitString(dshDC3.TempUnit);
            saValues[1] = sCaption + " [" + sUnitStr + "] ";

            sCaption = "Actual X";
            CSharedObjects.UnitConversionHP01(0.0, SubDSDC3.MeasRangeXAct, dshDC3.TempUnit);
            sUnitStr = CSharedObjects.GetUnitString(dshDC3.TempUnit);
            saValues[2] = sCaption + " [" + sUnitStr + "] ";

            sCaption = "Actual Y";
            CSharedObjects.UnitConversionHP01(0.0, SubDSDC3.MeasRangeYAct, dshDC3.TempUnit);
            sUnitStr = CSharedObjects.GetUnitString(dshDC3.TempUnit);
            saValues[3] = sCaption + " [" + sUnitStr + "] ";

            sCaption = "Actual Z";
            CSharedObjects.UnitConversionHP01(0.0, SubDSDC3.MeasRangeZAct, dshDC3.TempUnit);
            sUnitStr = CSharedObjects.GetUnitString(dshDC3.TempUnit);
            saValues[4] = sCaption + " [" + sUnitStr + "] ";

            sCaption = "Actual RSS";
            CSharedObjects.UnitConversionHP01(0.0, SubDSDC3.MeasRangeTotalAct, dshDC3.TempUnit);
            sUnitStr = CSharedObjects.GetUnitString(dshDC3.TempUnit);
            saValues[5] = sCaption + " [" + sUnitStr + "] ";

            sCaption = CDictionary.GetDictionaryEntry("ColumnDSValuesSpan");
            // The span heading's unit comes from GetUnitStringForFreq(Span), not from the display
            // unit.
            sUnitStr = CSharedObjects.GetUnitStringForFreq(dshDC3.Span);
            saValues[6] = sCaption + " [" + sUnitStr + "]";

            return saValues;
        }


        public static String[] GetColumnCaptionStringsDC3(CDatasetHeaderDC3 dshDC3)
        {
            return GetColumnCaptionStringsDC3(dshDC3, false);
        }

        /// <summary>
        /// Eight headings: type-of-result, a result heading chosen by ResultType, Actual X, Y, Z
        /// and RSS, span and range, plus GPS. The Average case writes its base text first and then
        /// appends (Lin) or (RMS) to the same cell, moving the cursor only on the append.
        /// </summary>
        public static String[] GetColumnCaptionStringsDC3(CDatasetHeaderDC3 dshDC3, Boolean GPSDataVisible)
        {
            Int32 iMax = 8;
            if (GPSDataVisible) iMax += 3;
            String[] sCell = new String[iMax];

            iMax = 0;

            sCell[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesTypeOfResult");
            switch (dshDC3.ResultType)
            {
                case teNBM.Measured_actual: // Normal
                    sCell[iMax++] = "Actual";
                    break;
                case teNBM.Measured_rms: // Average
                    sCell[iMax] = "Average";
                    if (dshDC3.Span == teNBM.Linear)
                    {
                        sCell[iMax++] += " (Lin)";
                    }
                    else
                    {
                        sCell[iMax++] += " (RMS)";
                    }
                    break;
                case teNBM.Measured_max:
                    sCell[iMax++] = "Max Hold";
                    break;
                default:
                    sCell[iMax++] = "";
                    break;
            }
            sCell[iMax++] = "Actual X";
            sCell[iMax++] = "Actual Y";
            sCell[iMax++] = "Actual Z";
            sCell[iMax++] = "Actual RSS";
            sCell[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesSpan");
            sCell[iMax++] = CDictionary.GetDictionaryEntry("labelRange");
            if (GPSDataVisible)
            {
                sCell[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLatitude");
                sCell[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLongitude");
                sCell[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesAltitude");
            }
            return sCell;
        }


        /// <summary>
        /// Shortcut for DC3 values with status but without GPS columns.
        /// </summary>
        public static String[][] GetColumnValueStringsDC3(CDatasetHeaderDC3 dshDC3, List<CSubDataset> SubDatasets, out Byte[][] SignalStatus)
        {
            return GetColumnValueStringsDC3(dshDC3, SubDatasets, out SignalStatus, false);
        }

        /// <summary>
        /// DC3 status gives one five-byte row per subdataset, with no zoom filter, so it lines up
        /// with every string row. Byte 0 follows the total chosen by ResultType with its own
        /// measurement range. Bytes 1 to 3 cover the X, Y and Z actual values and byte 4 the total
        /// actual value, each checked against the ceiling of the range stored beside it.
        /// </summary>
        public static String[][] GetColumnValueStringsDC3(CDatasetHeaderDC3 dshDC3, List<CSubDataset> SubDatasets, out Byte[][] SignalStatus, Boolean GPSDataVisible)
        {
            Int32 Count = SubDatasets.Count;

            Byte[] ArrCellValues;
            CSubDatasetDC3 subDSDC3;
            List<Byte[]> lstSignalStatus = new List<Byte[]>(Count);
            Single Value;
            teNBM eRange;
            for (Int32 i = 0; i < Count; i++)
            {
                ArrCellValues = new Byte[5];
                subDSDC3 = (CSubDatasetDC3)SubDatasets[i];

                ArrCellValues[0] = SignalStatusForValueHP01Limit(subDSDC3.MeasRangeTotalRT, subDSDC3.TotalRT);

                // The total and its range are chosen together so that the ceiling always belongs
                // to the value being compared. An unknown ResultType compares 0, which never
                // exceeds a ceiling of 0 or more.
                switch (dshDC3.ResultType)
                {
                    case teNBM.Measured_rms:
                        Value = subDSDC3.TotalRT;
                        eRange= subDSDC3.MeasRangeTotalRT;
                        break;
                    case teNBM.Measured_max:
                        Value = subDSDC3.TotalMax;
                        eRange= subDSDC3.MeasRangeTotalMax;
                        break;
                    case teNBM.Measured_actual:
                        Value = subDSDC3.TotalAct;
                        eRange = subDSDC3.MeasRangeTotalAct;
                        break;
                    default:
                        Value = 0.0f;
                        eRange= subDSDC3.MeasRangeTotalAct;
                        break;
                }
                ArrCellValues[0] = SignalStatusForValueHP01Limit(eRange, Value);
                ArrCellValues[1] = SignalStatusForValueHP01Limit(subDSDC3.MeasRangeXAct, subDSDC3.XAct);
                ArrCellValues[2] = SignalStatusForValueHP01Limit(subDSDC3.MeasRangeYAct, subDSDC3.YAct);
                ArrCellValues[3] = SignalStatusForValueHP01Limit(subDSDC3.MeasRangeZAct, subDSDC3.ZAct);
                ArrCellValues[4] = SignalStatusForValueHP01Limit(subDSDC3.MeasRangeTotalAct, subDSDC3.TotalAct);
                lstSignalStatus.Add(ArrCellValues);
            }
            SignalStatus = lstSignalStatus.ToArray();
            return GetColumnValueStringsDC3(dshDC3, SubDatasets, GPSDataVisible);
        }


        /// <summary>
        /// Every subdataset yields a row, and the first cell is always the Normal_HP01 dictionary
        /// label. Values are converted with UnitConversionHP01 from their own measurement range to
        /// TempUnit. The axis cells pass their polarity to TriadValueToString. The range cell is
        /// derived from the X-axis range and value. Header GPS appears only in the first row.
        /// </summary>
        public static String[][] GetColumnValueStringsDC3(CDatasetHeaderDC3 dshDC3, List<CSubDataset> SubDatasets, Boolean GPSDataVisible)
        {
            Boolean GPSDataFound = false;
            Int32 iMax, Count = SubDatasets.Count;

            Double UnitValue;
            CSubDatasetDC3 subDSDC3;
            String[] ArrCellValues;
            List<String[]> lstArrCellValues = new List<String[]>(Count);

            for (Int32 i = 0; i < Count; i++)
            {
                iMax = 8;
                if (GPSDataVisible) iMax += 3;
                ArrCellValues = new String[iMax];
                subDSDC3 = (CSubDatasetDC3)SubDatasets[i];

                Single Value;
                teNBM eRange;
                iMax = 0;
                ArrCellValues[iMax++] = CDictionary.GetDictionaryEntry(teNBM.Normal_HP01.ToString());
                // The total cell follows ResultType in the same way as the status overload. An
                // unknown type shows 0 converted from the actual-value range.
                switch (dshDC3.ResultType)
                {
                    case teNBM.Measured_actual:
                        Value = subDSDC3.TotalAct;
                        eRange = subDSDC3.MeasRangeTotalAct;
                        break;
                    case teNBM.Measured_rms:
                        Value = subDSDC3.TotalRT;
                        eRange = subDSDC3.MeasRangeTotalRT;
                        break;
                    case teNBM.Measured_max:
                        Value = subDSDC3.TotalMax;
                        eRange = subDSDC3.MeasRangeTotalMax;
                        break;
                    default:
                        Value = 0.0f;
                        eRange = subDSDC3.MeasRangeTotalAct;
                        break;
                }
                UnitValue = CSharedObjects.UnitConversionHP01(Value, eRange, dshDC3.TempUnit);
                ArrCellValues[iMax++] = CSharedObjects.TriadValueToString(UnitValue, dshDC3.TempUnit, dshDC3.TempResultsFormat, teNBM.Normal);

                UnitValue = CSharedObjects.UnitConversionHP01(subDSDC3.XAct, subDSDC3.MeasRangeXAct, dshDC3.TempUnit);
                // The axis cells pass their stored polarity instead of teNBM.Normal, so the sign
                // presentation comes from the subdataset.
                ArrCellValues[iMax++] = CSharedObjects.TriadValueToString(UnitValue, dshDC3.TempUnit, dshDC3.TempResultsFormat, subDSDC3.PolarityXAct);
                
                UnitValue = CSharedObjects.UnitConversionHP01(subDSDC3.YAct, subDSDC3.MeasRangeYAct, dshDC3.TempUnit);
                ArrCellValues[iMax++] = CSharedObjects.TriadValueToString(UnitValue, dshDC3.TempUnit, dshDC3.TempResultsFormat, subDSDC3.PolarityYAct);
                
                UnitValue = CSharedObjects.UnitConversionHP01(subDSDC3.ZAct, subDSDC3.MeasRangeZAct, dshDC3.TempUnit);
                ArrCellValues[iMax++] = CSharedObjects.TriadValueToString(UnitValue, dshDC3.TempUnit, dshDC3.TempResultsFormat, subDSDC3.PolarityZAct);

                UnitValue = CSharedObjects.UnitConversionHP01(subDSDC3.TotalAct, subDSDC3.MeasRangeTotalAct, dshDC3.TempUnit);
                ArrCellValues[iMax++] = CSharedObjects.TriadValueToString(UnitValue, dshDC3.TempUnit, dshDC3.TempResultsFormat, teNBM.Normal);

                ArrCellValues[iMax++] = CSharedObjects.SpanToString(dshDC3.Span) ;
                // The range cell uses the X-axis range and value only. The other axes may have
                // different ranges that are not shown here.
                ArrCellValues[iMax++] = CSharedObjects.HP01UnitTypforRangeToString(subDSDC3.MeasRangeXAct, dshDC3.TempUnit, subDSDC3.XAct);

                if (GPSDataVisible)
                {
                    // Header GPS appears once, in the first row, and later rows get empty strings.
                    if (!GPSDataFound)
                    {
                        GPSDataFound = true;
                        ArrCellValues[iMax++] = CSharedObjects.LatitudeValueToString(dshDC3.GPSLatitude, CApplicationSettings.GPSFormat);
                        ArrCellValues[iMax++] = CSharedObjects.LongitudeValueToString(dshDC3.GPSLongitude, CApplicationSettings.GPSFormat);
                        ArrCellValues[iMax++] = CSharedObjects.GPSAltitudeToString(dshDC3.GPSAltitude, CApplicationSettings.GPSAltitudeUnit);
                    }
                    else
                    {
                        ArrCellValues[iMax++] = String.Empty;
                        ArrCellValues[iMax++] = String.Empty;
                        ArrCellValues[iMax++] = String.Empty;
                    }
                }
                lstArrCellValues.Add(ArrCellValues);
            }
            return lstArrCellValues.ToArray();
        }
        #endregion -------------- HP01 DC Methods ------------

        #region -------------- HP01 DCT Methods ------------     
        /// <summary>
        /// Reuses the label1DSValuesLFT template and the same median and post-averaging logic as
        /// GetTableCaptionLFT. $06$ is filled with SpanToString instead of EHPSpanToString.
        /// </summary>
        public static String GetTableCaptionDCT(CDatasetHeaderDCT dshDCT, Int32 CountSubDSs)
        {
            TimeSpan ts = TimeSpan.FromSeconds(CountSubDSs * dshDCT.TimerInterval);
            Int32 Hours = ts.Days * 24 + ts.Hours;
            String GridCaption = CDictionary.GetDictionaryEntry("label1DSValuesLFT");
            GridCaption = GridCaption.Replace("$01$", dshDCT.StoringDateTime.ToString(CApplicationSettings.TimeFormat, CSharedObjects.DateTimeFormatInfo));
            GridCaption = GridCaption.Replace("$02$", Hours.ToString());
            GridCaption = GridCaption.Replace("$03$", ts.Minutes.ToString());
            GridCaption = GridCaption.Replace("$04$", ts.Seconds.ToString());
            GridCaption = GridCaption.Replace("$05$", dshDCT.TimerInterval.ToString());
            GridCaption = GridCaption.Replace("$06$", CSharedObjects.SpanToString(dshDCT.Span));

            if (dshDCT.TempGraphResultsDisplay == teNBM.Actual_value)
            {
                GridCaption += ", ";
                GridCaption += CDictionary.GetDictionaryEntry("label2DSValuesLFT");
                GridCaption += " ";
                String sMedian = GetTableCaptionDCT_StringMedianVal(dshDCT);
                GridCaption += sMedian;
            }

            if (dshDCT.TempGraphResultsDisplay == teNBM.Post_Averaging)
            {
                Int32 Minutes = dshDCT.TempPostAvgRmsTime / 60;
                Int32 Seconds = dshDCT.TempPostAvgRmsTime - (Minutes * 60);
                GridCaption += "\n" + CDictionary.GetDictionaryEntry("labelDSPostAvg");
                GridCaption = GridCaption.Replace("$01$", Minutes.ToString("00"));
                GridCaption = GridCaption.Replace("$02$", Seconds.ToString("00"));
            }
            if (dshDCT.TempGraphResultsDisplay == teNBM.Post_Averaging_Mean)
            {
                Int32 Minutes = dshDCT.TempPostAvgMeanTime / 60;
                Int32 Seconds = dshDCT.TempPostAvgMeanTime - (Minutes * 60);
                GridCaption += "\n" + CDictionary.GetDictionaryEntry("labelDSPostAvg");
                GridCaption = GridCaption.Replace("$01$", Minutes.ToString("00"));
                GridCaption = GridCaption.Replace("$02$", Seconds.ToString("00"));
            }
            return GridCaption;
        }

        /// <summary>
        /// Converts the median with UnitConversionHP01 from the header Unit and formats it with the
        /// graph formatter.
        /// </summary>
        public static String GetTableCaptionDCT_StringMedianVal(CDatasetHeaderDCT dshDCT)
        {
            Double UnitValue = CSharedObjects.UnitConversionHP01(dshDCT.TempActMedianValue, dshDCT.Unit, dshDCT.TempUnit);
            return CSharedObjects.TriadValueGraphToString(UnitValue, dshDCT.TempUnit, dshDCT.TempResultsFormat);
        }

        /// <summary>
        /// Five headings: Index, date/time, a mode-dependent value heading suffixed with the
        /// Normal_HP01 label, frequency and range, plus GPS.
        /// </summary>
        public static String[] GetColumnCaptionStringsDCT(CDatasetHeaderDCT dshDCT, Boolean GPSDataVisible)
        {
            Int32 iMax = 5;
            if (GPSDataVisible) iMax += 3;
            String sUnit;
            String[] sCell = new String[iMax];
            iMax = 0;
            sUnit = " (" + CDictionary.GetDictionaryEntry(teNBM.Normal_HP01.ToString()) + ")";

            sCell[iMax++] = "Index";
            sCell[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesDateTime");
            switch (dshDCT.TempGraphResultsDisplay)
            {
                case teNBM.Post_Averaging: sCell[iMax++] = "Post-Avg RMS" + sUnit; break;
                case teNBM.Post_Averaging_Mean: sCell[iMax++] = "Post-Avg MEAN" + sUnit; break;
                case teNBM.Actual_value: sCell[iMax++] = "Act" + sUnit; break;
                default: sCell[iMax++] = "Act" + sUnit; break;
            }
            sCell[iMax++] = CDictionary.GetDictionaryEntry("labelFrequency");
            sCell[iMax++] = CDictionary.GetDictionaryEntry("labelRange");
            if (GPSDataVisible)
            {
                sCell[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLatitude");
                sCell[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesLongitude");
                sCell[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesAltitude");
            }
            return sCell;
        }

        /// <summary>
        /// DCT status gives one byte per zoomed timer row. In post-averaging modes the values are
        /// compared with the ceiling for the header Unit. For raw rows the ceiling is recomputed
        /// from each subdataset's MeasRangeTotal, so each row can use a different limit.
        /// </summary>
        public static String[][] GetColumnValueStringsDCT(CDatasetHeaderDCT dshDCT, List<CSubDataset> SubDatasets, out Byte[][] SignalStauts, Boolean GPSDataVisible)
        {
            Boolean IsPostAvgRmsResults = (dshDCT.TempGraphResultsDisplay == teNBM.Post_Averaging);
            Boolean IsPostAvgMeanResults = (dshDCT.TempGraphResultsDisplay == teNBM.Post_Averaging_Mean);
            Int32 Count = SubDatasets.Count;

            Byte[] ArrCellValues;
            List<Byte[]> lstSignalStatus = new List<Byte[]>(Count);

            Double EmaxAinUserUnit = SignalMaxForValueHP01Limit(dshDCT.Unit); 

            Single rTime;
            for (Int32 i = 0; i < Count; i++)
            {
                if (InsideZoomRangeTIM(Count, i, dshDCT.TimerInterval, dshDCT.TempXMin, dshDCT.TempXMax, out rTime))
                {
                    ArrCellValues = new Byte[1];
                    if (IsPostAvgRmsResults)
                    {
                        if (dshDCT.TempPostAvgRmsValues[i] > EmaxAinUserUnit) ArrCellValues[0] = SignalOD;
                    }
                    else if (IsPostAvgMeanResults)
                    {
                        if (dshDCT.TempPostAvgMeanValues[i] > EmaxAinUserUnit) ArrCellValues[0] = SignalOD;
                    }
                    else 
                    {
                        CSubDatasetDCT subDSDCT = (CSubDatasetDCT)SubDatasets[i];
                        // Overwriting the limit here cannot affect post-averaged rows, because the
                        // mode is fixed for the whole call and those branches never reach this
                        // line.
                        EmaxAinUserUnit = SignalMaxForValueHP01Limit(subDSDCT.MeasRangeTotal);
                        if (subDSDCT.Total > EmaxAinUserUnit) ArrCellValues[0] = SignalOD;
                    }
                    lstSignalStatus.Add(ArrCellValues);
                }
            }
            SignalStauts = lstSignalStatus.ToArray();
            return GetColumnValueStringsDCT(dshDCT, SubDatasets, GPSDataVisible);
        }

        /// <summary>
        /// DCT rows: the value is converted with UnitConversionHP01 from Unit in post-averaging
        /// modes, or from the subdataset's range otherwise. The frequency cell always shows the
        /// wideband label. The range cell comes from MeasRangeTotal and Total.
        /// </summary>
        public static String[][] GetColumnValueStringsDCT(CDatasetHeaderDCT dshDCT, List<CSubDataset> SubDatasets, Boolean GPSDataVisible)
        {
            Boolean IsPostAvgRmsResults = (dshDCT.TempGraphResultsDisplay == teNBM.Post_Averaging);
            Boolean IsPostAvgMeanResults = (dshDCT.TempGraphResultsDisplay == teNBM.Post_Averaging_Mean);
            Int32 iMax, Count = SubDatasets.Count;

            double UnitValue;
            String[] ArrCellValues;
            List<String[]> lstArrCellValues = new List<String[]>(Count);

            Single rTime;
            for (Int32 i = 0; i < Count; i++)
            {
                if (InsideZoomRangeTIM(Count, i, dshDCT.TimerInterval, dshDCT.TempXMin, dshDCT.TempXMax, out rTime))
                {
                    iMax = 5;
                    if (GPSDataVisible) iMax += 3;
                    ArrCellValues = new String[iMax];

                    CSubDatasetDCT subDSDCT = (CSubDatasetDCT)SubDatasets[i];

                    iMax = 0;
                    ArrCellValues[iMax++] = (i + 1).ToString();
                    DateTime dtTime = dshDCT.StoringDateTime.AddSeconds(rTime);
                    ArrCellValues[iMax++] = dtTime.ToString(CApplicationSettings.DateAndTimeFormat, CSharedObjects.DateTimeFormatInfo);
                    if (IsPostAvgRmsResults)
                    {
                        UnitValue = CSharedObjects.UnitConversionHP01(dshDCT.TempPostAvgRmsValues[i], dshDCT.Unit, dshDCT.TempUnit);
                    }
                    else if (IsPostAvgMeanResults)
                    {
                        UnitValue = CSharedObjects.UnitConversionHP01(dshDCT.TempPostAvgMeanValues[i], dshDCT.Unit, dshDCT.TempUnit);
                    }
                    else 
                    {
                        // Raw totals are converted from the range recorded with each subdataset,
                        // the same range used for its ceiling in the status overload.
                        UnitValue = CSharedObjects.UnitConversionHP01(subDSDCT.Total, subDSDCT.MeasRangeTotal, dshDCT.TempUnit);
                    }
                    ArrCellValues[iMax++] = CSharedObjects.TriadValueToString(UnitValue, dshDCT.TempUnit, dshDCT.TempResultsFormat, teNBM.Normal);
                    ArrCellValues[iMax++] = CDictionary.GetDictionaryEntry("ColumnDSValuesWideband");
                    ArrCellValues[iMax++] = CSharedObjects.HP01UnitTypforRangeToString(subDSDCT.MeasRangeTotal, dshDCT.TempUnit, subDSDCT.Total);
                    if (GPSDataVisible)
                    {
                        // iMax is 5 at this point, so iMax - 3 is the value cell. If that text is
                        // --, all three GPS cells become --, filling cells 5, 6 and 7 in
                        // left-to-right index order.
                        if (String.Compare(ArrCellValues[iMax-3], "--") == 0)
                        {
                            ArrCellValues[iMax++] = ArrCellValues[iMax++] = ArrCellValues[iMax++] = "--";
                        }
                        else
                        {
                            ArrCellValues[iMax++] = CSharedObjects.LatitudeValueToString(subDSDCT.GPSLatitude, CApplicationSettings.GPSFormat);
                            ArrCellValues[iMax++] = CSharedObjects.LongitudeValueToString(subDSDCT.GPSLongitude, CApplicationSettings.GPSFormat);
                            ArrCellValues[iMax++] = CSharedObjects.GPSAltitudeToString(subDSDCT.GPSAltitude, CApplicationSettings.GPSAltitudeUnit);
                        }
                    }
                    lstArrCellValues.Add(ArrCellValues);
                }
            }
            return lstArrCellValues.ToArray();
        }
        #endregion -------------- HP01 DCT Methods ------------


    }
}
