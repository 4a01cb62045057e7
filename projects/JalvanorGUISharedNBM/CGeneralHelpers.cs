/*
 * Builds the parallel name and value string arrays that describe a dataset header as a parameter
 * table. There are three layouts, chosen by dataset type: 49 high-frequency rows, 28 EHP rows and
 * 26 HP01 rows. FillArrayParamNames points the shared static astrParamNames at the name array for
 * the layout and reports through bChange whether the selection moved. FillArrayParamValues picks
 * the layout by the same type groups and returns a fresh value array whose index i belongs to name
 * i. Callers pairing the two must select names for the same dataset type they pass for values, or
 * the rows misalign.
 */
using Jalvanor.Constants.NBM;
using Jalvanor.Datasets.NBM;
using System;

namespace Jalvanor.NBM_TS
{
    /// <summary>
    /// All state lives in the four static fields, so every caller shares one current name
    /// selection.
    /// </summary>
    public static class CGeneralHelpers
    {

        /// <summary>
        /// Currently selected name array; null until the first FillArrayParamNames call. The shown
        /// code only ever assigns one of the three arrays below to it, so reference comparison
        /// identifies the active layout.
        /// </summary>
        public static String[] astrParamNames = null;
        /// <summary>
        /// 28 names for the EHP layout, index-aligned with FillArrayParamValuesForEHP.
        /// </summary>
        public static String[] astrParamNamesEHP = null;
        /// <summary>
        /// 26 names for the HP01 layout, index-aligned with FillArrayParamValuesForHP01.
        /// </summary>
        public static String[] astrParamNamesHP01 = null;
        /// <summary>
        /// 49 names for the high-frequency layout used for every type outside the EHP and HP01
        /// groups, index-aligned with the array built in FillArrayParamValues.
        /// </summary>
        public static String[] astrParamNamesRF = null;


        /// <summary>
        /// Passes DTY_UNKNOWN, which matches neither type group, so this selects the high-frequency
        /// names; the change flag is discarded.
        /// </summary>
        public static void FillArrayParamNames()
        {
            bool bChange;
            FillArrayParamNames(teNBM.DTY_UNKNOWN, out bChange);
        }



        //Uses the Function FillArrayParamNames(teNBM eDatasetType) with the DatasetType of the activeDataset
        public static void FillArrayParamNames(CDataset Dataset)
        {
            bool bChange;
            // Selects by the header's dataset type and drops the change flag; Dataset and its
            // header must be non-null because they are read before anything else.
            FillArrayParamNames(Dataset.DatasetHeader.DatasetType, out bChange);
        } // FillArrayParamNames

        //Uses the Function FillArrayParamNames(teNBM eDatasetType) with the DatasetType of the activeDataset
        public static void FillArrayParamNames(CDataset Dataset, out bool bChange)
        {
            // Same selection, but forwards bChange so the caller can skip rebuilding a display
            // when the layout did not switch.
            FillArrayParamNames(Dataset.DatasetHeader.DatasetType, out bChange);
        } // FillArrayParamNames


        //Fills Array astrParamNames with parameter names (called by Reset)
        public static void FillArrayParamNames(teNBM eDatasetType, out bool bChange)
        {
            // Assume a change; each branch below clears the flag only when astrParamNames already
            // refers to the array it is about to select.
            bChange = true;

            // The three arrays are created only while astrParamNames is null, that is on the first
            // call. Later calls reuse the same objects, which is what makes the reference
            // comparisons below meaningful.
            if (astrParamNames == null)
            {
            // Row order here is the index contract for FillArrayParamValues: Results Format is row
            // 34, Auto-Zero Interval 35 and Result Type 36, and rows 37 to 48, from Averaging Time
            // to Time progress, are filled per dataset type.
            astrParamNamesRF = new String[]
            {
                "Operating Mode",
                "Number of Sub Indices",
                "Storing Date",
                "Storing Time",
                "Dataset Type",
                "Voice Comment Available",
                "Dataset Fine Type",
                "GPS Flag",
                "Device Product Name",
                "Device Serial Number",
                "Device Cal Due Date",
                "Probe Product Name",
                "Probe Serial Number",
                "Probe Cal Due Date",
                "Probe Field Type",
                "Probe Connection Type",
                "Probe Lower Frequency Limit A",
                "Probe Upper Frequency Limit A",
                "Probe Lower Frequency Limit B",
                "Probe Upper Frequency Limit B",
                "Probe Emin A",
                "Probe Emax A",
                "Probe Emin B",
                "Probe Emax B",
                "Shaped Probe",
                "Standard ID",
                "Standard Name",
                "Apply Standard",
                "Frequency",
                "Apply Correction Frequency",
                "Eref_E(f)",
                "Eref_H(f)",
                "Combi Probe Use",
                "Unit",
                "Results Format",
                "Auto-Zero Interval",
                "Result Type",
                "Averaging Time",
                "Average Progress",
                "Spatial AVG Mode",
                "Store Condition",
                "Storing Range",
                "Cond. Stop Time",
                "Upper Threshold",
                "Lower Threshold",
                "Timer Interval",
                "Timer Duration",
                "History Time Scale",
                "Time progress of current segment"
            };
        
           // Row order matches FillArrayParamValuesForEHP, e.g. Result Type at 17, Frequency Mode
           // at 24 and Axis at 27.
           astrParamNamesEHP = new String[]
           {
            "Operating Mode",
            "Number of Sub Indices",
            "Storing Date",
            "Storing Time",
            "Dataset Type",
            "Voice Comment Available",
            "Dataset Fine Type",
            "GPS Flag",
            "Device Product Name",
            "Device Serial Number",
            "Device Cal Due Date",
            "Probe Product Name",
            "Probe Serial Number",
            "Probe Cal Due Date",
            "Probe Connection Type",
            "Standard ID",
            "Standard Name",
            "Result Type",
            "Timer Interval",
            "Timer Duration",
            "History Time Scale",
            "Time progress of current segment",
            "Averaging Samples",
            "Averaging Samples Progress",
            "Frequency Mode",
            "Span",
            "Field Range",
            "Axis"
            };



            // Row order matches FillArrayParamValuesForHP01; without the Standard and history
            // rows, Result Type sits at 15, and Temperature and Humidity take rows 24 and 25.
            astrParamNamesHP01 = new String[]
           {
            "Operating Mode",
            "Number of Sub Indices",
            "Storing Date",
            "Storing Time",
            "Dataset Type",
            "Voice Comment Available",
            "Dataset Fine Type",
            "GPS Flag",
            "Device Product Name",
            "Device Serial Number",
            "Device Cal Due Date",
            "Probe Product Name",
            "Probe Serial Number",
            "Probe Cal Due Date",
            "Probe Connection Type",
            "Result Type",
            "Timer Interval",
            "Timer Duration",
            "Averaging Samples",
            "Averaging Samples Progress",
            "Frequency Mode",
            "Span",
            "Field Range",
            "Axis",
            "Temperature",
            "Humidity"
            };

            }
            // These seven EHP types must stay in step with the same list in FillArrayParamValues;
            // a type listed in only one place would pair 28 names with 49 values or the reverse.
            if ((eDatasetType == teNBM.DTY_EHP_LFS)
                || (eDatasetType == teNBM.DTY_EHP_LFST)
                || (eDatasetType == teNBM.DTY_EHP_LFSV)
                || (eDatasetType == teNBM.DTY_EHP_LFM)
                || (eDatasetType == teNBM.DTY_EHP_LFT)
                || (eDatasetType == teNBM.DTY_EHP_WPHV)
                || (eDatasetType == teNBM.DTY_EHP_WPH))
            {
                // Reference equality, not content comparison: the flag says whether the selection
                // switched arrays.
                if (astrParamNames == astrParamNamesEHP)
                {
                   bChange = false;
                }
                // Assigning the shared field means any other code reading astrParamNames sees the
                // new layout at once.
                astrParamNames = astrParamNamesEHP;
            }
            else if ((eDatasetType == teNBM.DTY_HP01_RES) || (eDatasetType == teNBM.DTY_HP01_TIM))
            {
                // Example: two consecutive calls with DTY_HP01_RES give bChange true, then false;
                // a following call with DTY_HP01_TIM also gives false, because both types share
                // this array.
                if (astrParamNames == astrParamNamesHP01)
                {
                    bChange = false;
                }
                astrParamNames = astrParamNamesHP01;
            }
            else
            {
                // Fallback for all other types, including DTY_UNKNOWN and the high-frequency types
                // handled in FillArrayParamValues.
                if (astrParamNames == astrParamNamesRF)
                {
                    bChange = false;
                }
                astrParamNames = astrParamNamesRF;
            }

           
        } // FillArryParamNames


        //Usage:
        //1.) FillStringArray(CDataset Dataset)
        //2.) Used by functions controlling device 
        public static String[] FillArrayParamValues(CDataset Dataset)
        {
            // Returns a new array on each call, so callers may change it without affecting later
            // results or the name arrays.
            CDatasetHeader Header = Dataset.DatasetHeader;


            // Dispatch uses the same type groups as FillArrayParamNames, so the returned length
            // (28, 26 or 49) matches the selected names.
            if ((Header.DatasetType == teNBM.DTY_EHP_LFS)
                || (Header.DatasetType == teNBM.DTY_EHP_LFST)
                || (Header.DatasetType == teNBM.DTY_EHP_LFSV)
                || (Header.DatasetType == teNBM.DTY_EHP_LFM)
                || (Header.DatasetType == teNBM.DTY_EHP_LFT)
                || (Header.DatasetType == teNBM.DTY_EHP_WPHV)
                || (Header.DatasetType == teNBM.DTY_EHP_WPH))
            {
                // The EHP builder returns its own 28-element array; nothing below runs for these
                // types.
                return FillArrayParamValuesForEHP(Dataset);
            }

            if ((Header.DatasetType == teNBM.DTY_HP01_TIM) || (Header.DatasetType == teNBM.DTY_HP01_RES))
            {
                // Both HP01 types get the 26-element layout; the builder decides which rows to
                // fill by type.
                return FillArrayParamValuesForHP01(Dataset);
            }


                //Fill Array
                String[] astrParamValues = new String[]
                {
                "HIGH FREQUENCY",                          //For historySegmentEvalution must be changed -> Override
                Dataset.CountSubDataset.ToString(),        //Number of Sub Datasets
                Header.StoringDateTime.ToString(CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo),          //strSavingDate
                Header.StoringDateTime.ToString(CApplicationSettings.TimeFormat, CSharedObjects.DateTimeFormatInfo),          //SavingTime
                Header.DatasetType.ToString(),           //Dataset Type
                String.Empty,                            //Voice Comment Available
                Header.DatasetFineType.ToString(),       //Dataset Fine Type
                Header.GPSFlag.ToString(),               //GPS Flag
                Header.DeviceProductName,                //Device Product Name
                Header.DeviceSerialNumber,               //Device Serial Number
                Header.DeviceCalDueDate.ToString(CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo),     //Device Cal Due Date
                Header.ProbeProductName,                 //Probe Product Name
                Header.ProbeSerialNumber,                //Probe Serial Number
                Header.ProbeCalDueDate.ToString(CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo),       //Probe Cal Due Date
                Header.ProbeFieldType.ToString(),        //Probe Field Type
                Header.ProbeConnectionType.ToString(),   //Probe Connection Type
                CSharedObjects.FreqToVariableTriadString(Header.ProbeLowerFreqLimitA), 
                CSharedObjects.FreqToVariableTriadString(Header.ProbeUpperFreqLimitA),
                CSharedObjects.FreqToVariableTriadString(Header.ProbeLowerFreqLimitB), 
                CSharedObjects.FreqToVariableTriadString(Header.ProbeUpperFreqLimitB), 
                CSharedObjects.TriadValueToString(Header.ProbeEminA, teNBM.EUN_V_PER_M, teNBM.EUN_DBM, teNBM.DPL_TWO),       //Probe Emin A
                CSharedObjects.TriadValueToString(Header.ProbeEmaxA, teNBM.EUN_V_PER_M, teNBM.EUN_DBM, teNBM.DPL_TWO),       //Probe Emax A
                CSharedObjects.TriadValueToString(Header.ProbeEminB, teNBM.EUN_V_PER_M, teNBM.EUN_DBM, teNBM.DPL_TWO),       //Probe Emin B
                CSharedObjects.TriadValueToString(Header.ProbeEmaxB, teNBM.EUN_V_PER_M, teNBM.EUN_DBM, teNBM.DPL_TWO),       //Probe Emax B
                Header.ShapedProbe.ToString(),           //Shaped Probe
                Header.StandardID.ToString(),
                Header.StandardName,
                Header.ApplyStandard.ToString(),
                CSharedObjects.FreqToVariableTriadString(Header.Frequency), 
                Header.FrequencyCorrection.ToString(),  
                CSharedObjects.TriadValueToString(Header.ErefE, teNBM.EUN_V_PER_M, teNBM.EUN_DBM, teNBM.DPL_TWO),
                CSharedObjects.TriadValueToString(Header.ErefH, teNBM.EUN_V_PER_M, teNBM.EUN_DBM, teNBM.DPL_TWO),
                Header.CombiProbeUse.ToString(),          
                CSharedObjects.GetUnitString(Header.FirstDisplayUnit), 
                String.Empty,         //so far no store format    "Results Format", but can't be written back in NBM.ini anyway
                Header.AutoZeroInterval,
                "-",
                "-",
                "-",
                "-",
                "-",
                "-",
                "-",
                "-",
                "-",
                "-",
                "-",
                "-",
                "-"
                };

            // The initializer fills rows 0 to 35 from the common header and leaves rows 36 to 48
            // as "-". The steps below overwrite single rows by index, so inserting a row in the
            // initializer or in astrParamNamesRF shifts every index used here. Any ResultsFormat
            // other than FormatFixed is shown as VARIABLE.
            if (Header.ResultsFormat == teNBM.FormatFixed)
            {
                astrParamValues[34] = "FIXED";
            }
            else
            {
                astrParamValues[34] = "VARIABLE";
            }

            //No Auto-Zero
            if ((!astrParamValues[35].Contains("OFF")) && (!astrParamValues[35].Contains("Off")))
            {
                // Row 35 starts as the header's AutoZeroInterval text. Unless it contains OFF or
                // Off, a minutes unit is appended: "5" becomes "5 min", while "OFF" stays as is.
                // The check is case-sensitive, so "off" would get the suffix.
                astrParamValues[35] = astrParamValues[35] + " min";
            }
            //CDataset Dataset
            if (Dataset.VoiceComment == null)
            {
                // Row 5 is left empty in the initializer and set here: FALSE when the dataset has
                // no voice comment object, TRUE otherwise.
                astrParamValues[5] = teNBM.FALSE.ToString();
            }
            else
            {
                astrParamValues[5] = teNBM.TRUE.ToString();
            }


            // Only the branch matching DatasetType fills its rows; every other per-type row keeps
            // "-". Each branch casts the header to its subclass, which throws InvalidCastException
            // if the header object does not match its declared type.
            if (Header.DatasetType == teNBM.NOR)
            {
                CDatasetHeaderNOR DatasetHeader = (CDatasetHeaderNOR)Header;
                astrParamValues[36] = DatasetHeader.ResultType.ToString();
                astrParamValues[37] = DatasetHeader.AvgTime.ToString() + " sec";
                astrParamValues[38] = DatasetHeader.AvgProgress.ToString() + " sec";
            }
            else if (Header.DatasetType == teNBM.XYZ)
            {
                CDatasetHeaderXYZ DatasetHeader = (CDatasetHeaderXYZ)Header;
                astrParamValues[36] = DatasetHeader.ResultType.ToString();
                astrParamValues[37] = DatasetHeader.AvgTime.ToString() + " sec";
                astrParamValues[38] = DatasetHeader.AvgProgress.ToString() + " sec";
            }
            else if (Header.DatasetType == teNBM.MON)
            {
                CDatasetHeaderMON DatasetHeader = (CDatasetHeaderMON)Header;
                // MON leaves Result Type (row 36) as "-" and fills only the averaging rows.
                astrParamValues[37] = DatasetHeader.AvgTime.ToString() + " sec";
                astrParamValues[38] = DatasetHeader.AvgProgress.ToString() + " sec";
            }
            else if (Header.DatasetType == teNBM.HST)
            {
                CDatasetHeaderHST DatasetHeader = (CDatasetHeaderHST)Header;
                astrParamValues[36] = DatasetHeader.ResultType.ToString();
                astrParamValues[37] = DatasetHeader.AvgTime.ToString() + " sec";
                astrParamValues[38] = DatasetHeader.AvgProgress.ToString() + " sec";
                // History time scale is shown in minutes here, while the EHP WPH layout shows it
                // in seconds.
                astrParamValues[47] = DatasetHeader.HistoryTimeScale.ToString() + " min";

                // Shows segment progress as sample count times sample period: the D specifier
                // needs TimeProgressCurrentSegment to be integral, and 1.0f / SampleRate is the
                // period in seconds. For example, 12 samples at SampleRate 4 give "12 * 0.25 sec".
                astrParamValues[48] = String.Format(CSharedObjects.NumberFormatInfo, "{0:D} * {1:0.##} sec", new Object[] { DatasetHeader.TimeProgressCurrentSegment, (1.0f / DatasetHeader.SampleRate) });
            }
            else if (Header.DatasetType == teNBM.SPA)
            {
                CDatasetHeaderSPA DatasetHeader = (CDatasetHeaderSPA)Header;
                // SPA fills only the spatial averaging mode; Result Type and the averaging rows
                // stay "-".
                astrParamValues[39] = DatasetHeader.SpatialAvgMode.ToString();
            }
            else if (Header.DatasetType == teNBM.TIM)
            {
                CDatasetHeaderTIM DatasetHeader = (CDatasetHeaderTIM)Header;
                astrParamValues[45] = DatasetHeader.TimerInterval.ToString() + " sec";
                // Days are folded into hours so durations over a day are not truncated: 1 day 2 h
                // 3 min 4 s becomes "26:03:04". D2 pads to two digits but does not cap, so 100
                // hours shows as "100".
                int hoursTotal = 24 * DatasetHeader.TimerDuration.Days;
                hoursTotal = hoursTotal + DatasetHeader.TimerDuration.Hours;
                astrParamValues[46] = String.Format("{0:D2}:{1:D2}:{2:D2}", (int)hoursTotal, (int)DatasetHeader.TimerDuration.Minutes, (int)DatasetHeader.TimerDuration.Seconds);
            }
            else if (Header.DatasetType == teNBM.CON)
            {
                CDatasetHeaderCON DatasetHeader = (CDatasetHeaderCON)Header;
                astrParamValues[40] = DatasetHeader.StoreCondition.ToString();
                astrParamValues[41] = DatasetHeader.StoreRange.ToString();
                astrParamValues[42] = DatasetHeader.StopTime.ToString(CApplicationSettings.TimeFormat, CSharedObjects.DateTimeFormatInfo);
                // Shaped probes express thresholds as percentages; otherwise the thresholds are
                // rendered through TriadValueToString with the header's own Unit, where the common
                // rows pass V/m.
                if (DatasetHeader.IsShapedProbe)
                {
                    astrParamValues[43] = CSharedObjects.PercentValueToString(DatasetHeader.UpperThreshold);
                    astrParamValues[44] = CSharedObjects.PercentValueToString(DatasetHeader.LowerThreshold);
                }
                else
                {
                    astrParamValues[43] = CSharedObjects.TriadValueToString(DatasetHeader.UpperThreshold, DatasetHeader.Unit, teNBM.EUN_DBM, teNBM.DPL_TWO);
                    astrParamValues[44] = CSharedObjects.TriadValueToString(DatasetHeader.LowerThreshold, DatasetHeader.Unit, teNBM.EUN_DBM, teNBM.DPL_TWO);
                }
            }
            // High-frequency types without a branch above return the common rows with every
            // per-type row as "-".
            return astrParamValues;
        }


        //Adaptation description view according to article #1178 (TableState A for Dataset Type 75)
        public static String[] FillArrayParamValuesForEHP(CDataset Dataset)
        {
            // Builds 28 values aligned with astrParamNamesEHP: rows 0 to 16 come from the common
            // header, rows 17 to 23 start as "-" and are filled per type, and rows 24 to 27 are
            // always set below.
            CDatasetHeader Header = Dataset.DatasetHeader;


            //Fill Array
            String[] astrParamValues = new String[]
            {
            "LOW FREQUENCY (EHP-50)",                       
            Dataset.CountSubDataset.ToString(),        //Number of Sub Datasets
            Header.StoringDateTime.ToString(CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo),          //strSavingDate
            Header.StoringDateTime.ToString(CApplicationSettings.TimeFormat, CSharedObjects.DateTimeFormatInfo),          //SavingTime
            Header.DatasetType.ToString(),           //Dataset Type
            String.Empty,                            //Voice Comment Available
            Header.DatasetFineType.ToString(),       //Dataset Fine Type
            Header.GPSFlag.ToString(),               //GPS Flag
            Header.DeviceProductName,                //Device Product Name
            Header.DeviceSerialNumber,               //Device Serial Number
            Header.DeviceCalDueDate.ToString(CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo),     //Device Cal Due Date
            Header.ProbeProductName,                 //Probe Product Name
            Header.ProbeSerialNumber,                //Probe Serial Number
            Header.ProbeCalDueDate.ToString(CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo),       //Probe Cal Due Date
            Header.ProbeConnectionType.ToString(),   //Probe Connection Type
            Header.StandardID.ToString(),
            Header.StandardName,
            "-", //"Result Type",
            "-", //"Timer Interval",
            "-", //"Timer Duration",
            "-", //"History Time Scale",
            "-", //"Time progress of current segment"
            "-", //"Averaging Samples",
            "-", //"Averaging Samples Progress",
            "-", //"Frequency Mode",
            "-", //"Span",
            "-", //"Field Range",
            "-" //"Axis"
            };

            //CDataset Dataset
            if (Dataset.VoiceComment == null)
            {
                // Same voice-comment rule as the high-frequency layout, at the same row 5.
                astrParamValues[5] = teNBM.FALSE.ToString();
            }
            else
            {
                astrParamValues[5] = teNBM.TRUE.ToString();
            }


            //B-Field Frequency Mode
            if(Header.FreqMode == teNBM.EFM_VALUE)
            {
             // The row text is looked up in CDictionary by key, so the label shown is whatever the
             // dictionary holds for that key.
             astrParamValues[24] = CDictionary.GetDictionaryEntry("ColumnDSValuesHighestPeak");
            }
            else // EFM_AVEFREQ
            {
             // Any FreqMode other than EFM_VALUE, not only average frequency, is shown with the
             // wideband text.
             astrParamValues[24] = CDictionary.GetDictionaryEntry("ColumnDSValuesWideband");
            }

            //B-Field Span
             astrParamValues[25] = CSharedObjects.EHPSpanToString(Header.Span);

             //B-Field Field Range
             astrParamValues[26] = CSharedObjects.EHPFieldTypToString(Header.FieldTyp);

            
      
            //B-Field Dataset Type specifics DC1 ... DC4 

            if (Header.DatasetType == teNBM.DTY_EHP_LFS) // 75
            {
                CDatasetHeaderLFS DatasetHeader = (CDatasetHeaderLFS)Header;
                // Overrides row 1 with a fixed "1" in place of the sub dataset count.
                astrParamValues[1] = "1"; //Exception: Dataset.CountSubDataset Empty for DCT1, because do not use header .set method -> fixed to 1
                astrParamValues[17] = DatasetHeader.ResultType.ToString();
                astrParamValues[22] = DatasetHeader.AvgSamples.ToString();
                astrParamValues[23] = DatasetHeader.AvgSamplesProgress.ToString();
            }
            else if (Header.DatasetType == teNBM.DTY_EHP_LFST) //76
            {
                CDatasetHeaderLFST DatasetHeader = (CDatasetHeaderLFST)Header;
                astrParamValues[1] = "1"; //Exception: Dataset.CountSubDataset Empty for DCT1, because do not use header .set method -> fixed to 1
                astrParamValues[17] = DatasetHeader.ResultType.ToString();
                astrParamValues[22] = DatasetHeader.AvgSamples.ToString();
                astrParamValues[23] = DatasetHeader.AvgSamplesProgress.ToString();
            }
            else if (Header.DatasetType == teNBM.DTY_EHP_LFM) //78
            {
                CDatasetHeaderLFM DatasetHeader = (CDatasetHeaderLFM)Header;
                // LFM fills only the averaging sample rows; Result Type stays "-".
                astrParamValues[22] = DatasetHeader.AvgSamples.ToString();
                astrParamValues[23] = DatasetHeader.AvgSamplesProgress.ToString();
            }
            else if (Header.DatasetType == teNBM.DTY_EHP_LFT) // 79
            {
                CDatasetHeaderLFT DatasetHeader = (CDatasetHeaderLFT)Header;
                // Same day-to-hour folding as the TIM branch of the high-frequency layout, written
                // to rows 18 and 19.
                astrParamValues[18] = DatasetHeader.TimerInterval.ToString() + " sec";
                int hoursTotal = 24 * DatasetHeader.TimerDuration.Days;
                hoursTotal = hoursTotal + DatasetHeader.TimerDuration.Hours;
                astrParamValues[19] = String.Format("{0:D2}:{1:D2}:{2:D2}", (int)hoursTotal, (int)DatasetHeader.TimerDuration.Minutes, (int)DatasetHeader.TimerDuration.Seconds);
            }

            //New Datasettype 
            if (Header.DatasetType == teNBM.DTY_EHP_WPHV) //113  -
            {
                // This second chain runs independently of the first, so it also sets the Axis row
                // for LFS, LFST, LFSV, LFM and LFT, which all reach the else and get AXM_ABS.
                CDatasetHeaderWPV DatasetHeader = (CDatasetHeaderWPV)Header;
                astrParamValues[17] = DatasetHeader.ResultType.ToString();
                astrParamValues[27] = DatasetHeader.AxisWPeakMethod.ToString();
            }
            else if (Header.DatasetType == teNBM.DTY_EHP_WPH) //114  -
            {
                CDatasetHeaderWPH DatasetHeader = (CDatasetHeaderWPH)Header;
                astrParamValues[17] = DatasetHeader.ResultType.ToString();
                
                // WPH shows the history time scale with an "s" suffix, and the segment progress
                // uses the same count-times-period format as HST, e.g. 40 samples at SampleRate 5
                // give "40 * 0.2 sec".
                astrParamValues[20] = DatasetHeader.HistoryTimeScaleWPeakMethod.ToString() + " s";
                astrParamValues[21] = String.Format(CSharedObjects.NumberFormatInfo, "{0:D} * {1:0.##} sec", new Object[] { DatasetHeader.TimeProgressCurrentSegment, (1.0f / DatasetHeader.SampleRate) });
                astrParamValues[27] = DatasetHeader.AxisWPeakMethod.ToString();
            }
            else
            {
                // LFSV has no branch in the first chain, so it keeps "-" in rows 17 to 23 and only
                // gets this axis value.
                astrParamValues[27] = teNBM.AXM_ABS.ToString();
            }

            return astrParamValues;
        }


        //Adaptation description view in PPL
        public static String[] FillArrayParamValuesForHP01(CDataset Dataset)
        {
            // Builds 26 values aligned with astrParamNamesHP01. Rows 15 to 25 start as "-", and
            // frequency mode, span and field range (rows 20 to 22) are always filled.
            CDatasetHeader Header = Dataset.DatasetHeader;

            //Fill Array
            String[] astrParamValues = new String[]
            {
            "LOW FREQUENCY (HP-01)",                       
            Dataset.CountSubDataset.ToString(),        //Number of Sub Datasets
            Header.StoringDateTime.ToString(CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo),          //strSavingDate
            Header.StoringDateTime.ToString(CApplicationSettings.TimeFormat, CSharedObjects.DateTimeFormatInfo),          //SavingTime
            Header.DatasetType.ToString(),           //Dataset Type
            String.Empty,                            //Voice Comment Available
            Header.DatasetFineType.ToString(),       //Dataset Fine Type
            Header.GPSFlag.ToString(),               //GPS Flag
            Header.DeviceProductName,                //Device Product Name
            Header.DeviceSerialNumber,               //Device Serial Number
            Header.DeviceCalDueDate.ToString(CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo),     //Device Cal Due Date
            Header.ProbeProductName,                 //Probe Product Name
            Header.ProbeSerialNumber,                //Probe Serial Number
            Header.ProbeCalDueDate.ToString(CApplicationSettings.DateFormat, CSharedObjects.DateTimeFormatInfo),       //Probe Cal Due Date
            Header.ProbeConnectionType.ToString(),   //Probe Connection Type
            "-", //"Result Type",
            "-", //"Timer Interval",
            "-", //"Timer Duration",
            "-", //"Averaging Samples",
            "-", //"Averaging Samples Progress",
            "-", //"Frequency Mode",
            "-", //"Span",
            "-", //"Field Range",
            "-",  //"Axis"
            "-", //"Temperature"
            "-",  //"Humidity"
            };



            //CDataset Dataset
            if (Dataset.VoiceComment == null)
            {
                astrParamValues[5] = teNBM.FALSE.ToString();
            }
            else
            {
                astrParamValues[5] = teNBM.TRUE.ToString();
            }

            //B-Field Frequency Mode
            if (Header.FreqMode == teNBM.EFM_VALUE)
            {
                // Same frequency-mode rule as the EHP layout, written to row 20 here; span and
                // field range below use SpanToString and HP01FieldTypToString in place of the EHP
                // converters.
                astrParamValues[20] = CDictionary.GetDictionaryEntry("ColumnDSValuesHighestPeak");
            }
            else // EFM_AVEFREQ
            {
                astrParamValues[20] = CDictionary.GetDictionaryEntry("ColumnDSValuesWideband");
            }

            //B-Field Span
            astrParamValues[21] = CSharedObjects.SpanToString(Header.Span);

            //B-Field Field Range
            astrParamValues[22] = CSharedObjects.HP01FieldTypToString(Header.FieldTyp);
      
            //B-Field Dataset Type specifics DC1 ... DC4 

            if (Header.DatasetType == teNBM.DTY_HP01_TIM) // 124
            {
                // DTY_HP01_TIM reads a CDatasetHeaderDC3 and fills the result type and averaging
                // rows, while DTY_HP01_RES below reads a CDatasetHeaderDCT and fills the timer
                // rows. Both fill Axis, Temperature and Humidity.
                CDatasetHeaderDC3 DatasetHeader = (CDatasetHeaderDC3)Header;
                astrParamValues[15] = DatasetHeader.ResultType.ToString();
                astrParamValues[18] = DatasetHeader.AvgSamples.ToString();
                astrParamValues[19] = DatasetHeader.AvgSamplesProgress.ToString();

                astrParamValues[23] = DatasetHeader.AxisMethod.ToString();
                // The "00.0" format pads to two integer digits and rounds to one decimal: 7.4
                // becomes "07.4 °C" and 23.46 becomes "23.5 °C".
                astrParamValues[24] = DatasetHeader.Temperature.ToString("00.0", CSharedObjects.NumberFormatInfo) + " °C";
                astrParamValues[25] = DatasetHeader.Humidity.ToString("00.0", CSharedObjects.NumberFormatInfo) + " %";
            }
            else if (Header.DatasetType == teNBM.DTY_HP01_RES)//127
            {
                CDatasetHeaderDCT DatasetHeader = (CDatasetHeaderDCT)Header;
                astrParamValues[16] = DatasetHeader.TimerInterval.ToString() + " sec";
                int hoursTotal = 24 * DatasetHeader.TimerDuration.Days;
                hoursTotal = hoursTotal + DatasetHeader.TimerDuration.Hours;
                // Uses the same day-to-hour folding as the other timer branches, so 2 days 1 h
                // show as "49:00:00".
                astrParamValues[17] = String.Format("{0:D2}:{1:D2}:{2:D2}", (int)hoursTotal, (int)DatasetHeader.TimerDuration.Minutes, (int)DatasetHeader.TimerDuration.Seconds);

                astrParamValues[23] = DatasetHeader.AxisMethod.ToString();
                astrParamValues[24] = DatasetHeader.Temperature.ToString("00.0", CSharedObjects.NumberFormatInfo) + " °C";
                astrParamValues[25] = DatasetHeader.Humidity.ToString("00.0", CSharedObjects.NumberFormatInfo) + " %";
            }

            // The dispatcher only sends the two HP01 types here; for either one, the rows its
            // branch skips keep "-".
            return astrParamValues;
        }

    }
}
