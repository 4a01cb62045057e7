/*
 * Turns a stream of probe samples into corrected field-strength results, running min/max values, a
 * sliding time average, per-interval history points and timer (TCS) interval records. Callers
 * first configure the instance with SetProbeData, SetSampleRate, Set_AvgTime, SetHistory_TimeScale
 * and the zeroing and timer setters, then push each sample through GetMeasDataCIB. Each queued
 * sample goes through CalcMeas, which applies the correction factor and derives RSS values,
 * updates the presum average, feeds the history and TCS accumulators, and decides when a pending
 * zeroing request may fire. Results reach listeners through the four events, and listeners read
 * them with GetSubDataSetHST and GetSubDataSetT1. The public setters and the sample loop share one
 * monitor, so configuration changes never interleave with a sample in progress.
 */
namespace Jalvanor.NBM_TS
{
    using Jalvanor;
    using Jalvanor.Constants.NBM;
    using Jalvanor.Datasets.NBM;
    using Jalvanor.DeviceCommunication.NBM;
    using System;

    public class CMeasFlow
    {
        /// <summary>
        /// Countdown that decides when queued samples are processed; GetMeasDataCIB decrements it
        /// and resets it to 1, so every enqueued sample is processed at once.
        /// </summary>
        private int m_nDataInd = 1;
        private const int m_nDATA_PROCESS = 1;
        /// <summary>
        /// Incoming samples waiting for CalcMeas, with room for 25 entries.
        /// </summary>
        private Jalvanor.CRingQueue<sFLOW_VALUE_CIB> m_ValCIBQueue = new Jalvanor.CRingQueue<sFLOW_VALUE_CIB>(25);
        /// <summary>
        /// Samples summed into one presum block, matching the block size of 10 used in
        /// CalcGeneralAvg.
        /// </summary>
        private const int m_nPRESUM_QUANTITY = 10;
        /// <summary>
        /// Seconds covered by one presum block, derived in SetSampleRate as 10 times the cycle time
        /// and truncated to an int.
        /// </summary>
        private int m_nTimeStepForAvg;
        private const int m_nMAX_AVG_BUFFER_SIZE = 900;
        /// <summary>
        /// Upper limit for nTreset: 900 blocks times m_nTimeStepForAvg, the full capacity of
        /// m_ValAvgQueue.
        /// </summary>
        private int m_nMaxAvgTime;
        /// <summary>
        /// Completed presum blocks of the sliding average window, oldest first; 0x384 gives the
        /// same 900-entry capacity as m_nMAX_AVG_BUFFER_SIZE.
        /// </summary>
        private Jalvanor.CRingQueue<sVALUE_CALC_RES> m_ValAvgQueue = new Jalvanor.CRingQueue<sVALUE_CALC_RES>(0x384);
        /// <summary>
        /// Set while a thread holds m_LockMeasObj through CheckLockedMeas, cleared just before
        /// ResetLocekdMeas releases it.
        /// </summary>
        private bool m_fLockedMeas;
        /// <summary>
        /// Monitor shared by the sample loop and the public setters.
        /// </summary>
        private readonly object m_LockMeasObj = new object();
        /// <summary>
        /// Number of history points per time scale; SetHistory_TimeScale divides by this value to
        /// get samples per point.
        /// </summary>
        public const int m_nMAX_HISTORY_BUFFER_SIZE = 200;
        private int m_nSampleRateLiveMeas_ms;
        private int m_nSampleRateLiveMeas_Hz;
        /// <summary>
        /// Seconds between two samples, 1 / sample rate in Hz.
        /// </summary>
        private double m_rdCIBCyclusTime;
        private CProbeDataResp m_CProbeDataResp;
        /// <summary>
        /// Multiplier applied to every raw probe result; stays 1.0 unless SetFreqCorr computes a
        /// frequency correction.
        /// </summary>
        private double m_rdKorrFact;
        /// <summary>
        /// Chooses which value (real time, average, max or max average) History_SetNewDataTemp
        /// stores as rfRssRT.
        /// </summary>
        private Jalvanor.Constants.NBM.teNBM m_eResultTyp;
        private bool m_fTimerRunning;
        /// <summary>
        /// Scale applied to all reported RSS values; set by SetProbeData from the probe's reference
        /// field strength.
        /// </summary>
        private float m_rfExporsureFact;
        /// <summary>
        /// Latest processed sample plus min and max values kept since the last ResetMinMax.
        /// </summary>
        private sFLOW_VALUE_INT m_sMeasData;
        /// <summary>
        /// Running sum of the samples in the current block of 10.
        /// </summary>
        private sVALUE_CALC_RES m_sPreSum;
        /// <summary>
        /// Sum of all presum blocks currently in the averaging window; a block is added when it is
        /// completed and subtracted when it is dequeued.
        /// </summary>
        private sVALUE_CALC_RES m_sAddedPreSum;
        private sAVG_RESULT m_sAvgResults;
        private int m_nData_ZeroTime;
        private sTCS_VALUE m_TCS_Value;
        private CSubDatasetT1 m_CSubT1;
        /// <summary>
        /// Last non-zeroing sample seen by TCS_Building, substituted for samples flagged as zeroing
        /// values.
        /// </summary>
        private sFLOW_VALUE_INT m_TCS_OldValidValue;
        private sDATA_HISTORY_HEADER_TEMP m_sHST_DATA;
        private sTCS_VALUE m_History_Value;
        /// <summary>
        /// Last non-zeroing sample seen by History_Building, used the same way for the history
        /// interval.
        /// </summary>
        private sFLOW_VALUE_INT m_History_OldValidValue;
        private CSubDatasetHST m_CSubHST;
        private sZEROING_VAL m_sZeroingVal;

        /// <summary>
        /// Raised from ZeroingCheck once a pending zeroing request reaches the end of the interval
        /// it waits for.
        /// </summary>
        public event MeasFlowCmdZeroingDelegate MeasFlowCmdZeroing;

        /// <summary>
        /// Raised for every processed sample with the scaled actual RSS value.
        /// </summary>
        public event MeasFlowNewActDataDelegate MeasFlowNewActData;

        /// <summary>
        /// Raised when a history interval completes; the new point is then available through
        /// GetSubDataSetHST.
        /// </summary>
        public event MeasFlowNewHistoryDataDelegate MeasFlowNewHistoryData;

        /// <summary>
        /// Raised when a TCS interval completes; the record is then available through
        /// GetSubDataSetT1.
        /// </summary>
        public event MeasFlowNewTimerDataDelegate MeasFlowNewTimerData;

        public CMeasFlow()
        {
        }

        /// <summary>
        /// Updates a running mean in place, where nActIntervalCount is the 1-based index of rdVal;
        /// for example, an old average of 4 with count 3 and a new value of 7 gives (4*2+7)/3 = 5.
        /// With count 1 the result is rdVal itself, whatever the old average.
        /// </summary>
        private void CalcAvg(double rdVal, ref double rdValAvg, int nActIntervalCount)
        {
            double rdOldAvg = rdValAvg;
            rdValAvg = (rdOldAvg * (nActIntervalCount - 1)) + rdVal;
            rdValAvg = rdValAvg / ((double) nActIntervalCount);
        }

        /// <summary>
        /// Returns 1.0 when correction is off. Otherwise it looks up the factor for rdFreq by
        /// linear interpolation between calibration points, squares it and divides by kAvg squared.
        /// Frequencies below the first point or above the last are clamped to the end factors, so
        /// at least one calibration point is required. For example, points 100 and 200 with factors
        /// 1.0 and 1.2 give 1.1 at frequency 150; with kAvg 1.0 the result is 1.21.
        /// </summary>
        private void CalcCorrectionFact(Jalvanor.Constants.NBM.teNBM eFreqCorr, double rdFreq, ref Jalvanor.DeviceCommunication.NBM.CProbeDataResp.CProbePart CProbePart, ref double rdKorrFact)
        {
            int nFreqCount = CProbePart.CalibrationFreqs.Length;
            if (eFreqCorr == Jalvanor.Constants.NBM.teNBM.ON)
            {
                if (rdFreq <= CProbePart.CalibrationFreqs[0])
                {
                    rdKorrFact = CProbePart.CorrectionFactors[0];
                }
                else if (rdFreq >= CProbePart.CalibrationFreqs[nFreqCount - 1])
                {
                    rdKorrFact = CProbePart.CorrectionFactors[nFreqCount - 1];
                }
                else
                {
                    // The loop finds the first point whose successor lies above rdFreq; an exact
                    // hit on a point uses that point's factor without interpolating.
                    for (int nInd = 0; nInd < (nFreqCount - 1); nInd++)
                    {
                        if (rdFreq == CProbePart.CalibrationFreqs[nInd])
                        {
                            rdKorrFact = CProbePart.CorrectionFactors[nInd];
                            break;
                        }
                        if (CProbePart.CalibrationFreqs[nInd + 1] > rdFreq)
                        {
                            double rdFreqLow = CProbePart.CalibrationFreqs[nInd];
                            double rdFreqHigh = CProbePart.CalibrationFreqs[nInd + 1];
                            double rdFactLow = CProbePart.CorrectionFactors[nInd];
                            double rdFactHigh = CProbePart.CorrectionFactors[nInd + 1];
                            rdKorrFact = (((rdFactHigh - rdFactLow) / (rdFreqHigh - rdFreqLow)) * (rdFreq - rdFreqLow)) + rdFactLow;
                            break;
                        }
                    }
                }
                // Squaring and normalising means a calibration factor equal to kAvg yields exactly
                // 1.0.
                rdKorrFact = (rdKorrFact * rdKorrFact) / (CProbePart.kAvg * CProbePart.kAvg);
            }
            else
            {
                rdKorrFact = 1.0;
            }
        }

        /// <summary>
        /// Computes a sliding time average in blocks of 10 samples. Each completed block is queued
        /// and added to m_sAddedPreSum. Once the queue holds nAvgSpan blocks, or nTreset has
        /// reached m_nMaxAvgTime, the oldest block is dequeued and subtracted; until then a zero
        /// block is subtracted, so the sum only grows. The average is the window sum times the
        /// cycle time divided by the elapsed span nTProgress. At 1 Hz with ten samples of 2.0, the
        /// first block gives nTreset 10, nTProgress 10 and an average of 20 * (1/10) = 2.0.
        /// </summary>
        private void CalcGeneralAvg()
        {
            // NBASE32 probes average the S, E and H channels separately; every other connection
            // type uses the single RSS channel.
            if (this.m_CProbeDataResp.ConnectionType != Jalvanor.Constants.NBM.teNBM.CONN_NBASE32)
            {
                this.m_sPreSum.rdResultRSS += this.m_sMeasData.sSensorResults.rdResultRSS;
            }
            else
            {
                this.m_sPreSum.rdResultRSS_S += this.m_sMeasData.sSensorResults.rdResultRSS_S;
                this.m_sPreSum.rdResultRSS_E += this.m_sMeasData.sSensorResults.rdResultRSS_E;
                this.m_sPreSum.rdResultRSS_H += this.m_sMeasData.sSensorResults.rdResultRSS_H;
            }
            this.m_sAvgResults.nPresumCount++;
            if (this.m_sAvgResults.nPresumCount == 10)
            {
                // nTreset counts the seconds averaged so far and grows by one block step at a time
                // until it is capped at m_nMaxAvgTime.
                if (this.m_sAvgResults.nTreset < this.m_nMaxAvgTime)
                {
                    this.m_sAvgResults.nTreset += this.m_nTimeStepForAvg;
                }
                else
                {
                    this.m_sAvgResults.nTreset = this.m_nMaxAvgTime;
                }
                // The divisor is the elapsed time until the window is full, then the configured
                // average time, so early averages are not diluted by empty window time.
                if (this.m_sAvgResults.nTreset < this.m_sAvgResults.nTavg)
                {
                    this.m_sAvgResults.nTProgress = this.m_sAvgResults.nTreset;
                }
                else
                {
                    this.m_sAvgResults.nTProgress = this.m_sAvgResults.nTavg;
                }
                this.m_ValAvgQueue.EnqueueNoExecption(this.m_sPreSum);
                sVALUE_CALC_RES rs = new sVALUE_CALC_RES();
                // The new block is enqueued before the count check, so the queue length already
                // includes it.
                if ((this.m_ValAvgQueue.Count < this.m_sAvgResults.nAvgSpan) && (this.m_sAvgResults.nTreset < this.m_nMaxAvgTime))
                {
                    rs.rdResultRSS = 0.0;
                    rs.rdResultRSS_S = 0.0;
                    rs.rdResultRSS_E = 0.0;
                    rs.rdResultRSS_H = 0.0;
                }
                else
                {
                    rs = this.m_ValAvgQueue.Dequeue();
                }
                if (this.m_CProbeDataResp.ConnectionType != Jalvanor.Constants.NBM.teNBM.CONN_NBASE32)
                {
                    this.m_sAddedPreSum.rdResultRSS = (this.m_sAddedPreSum.rdResultRSS + this.m_sPreSum.rdResultRSS) - rs.rdResultRSS;
                    this.m_sAvgResults.sAvg.rdResultRSS = this.m_sAddedPreSum.rdResultRSS * (this.m_rdCIBCyclusTime / ((double) this.m_sAvgResults.nTProgress));
                }
                else
                {
                    this.m_sAddedPreSum.rdResultRSS_S = (this.m_sAddedPreSum.rdResultRSS_S + this.m_sPreSum.rdResultRSS_S) - rs.rdResultRSS_S;
                    this.m_sAvgResults.sAvg.rdResultRSS_S = this.m_sAddedPreSum.rdResultRSS_S * (this.m_rdCIBCyclusTime / ((double) this.m_sAvgResults.nTProgress));
                    this.m_sAddedPreSum.rdResultRSS_E = (this.m_sAddedPreSum.rdResultRSS_E + this.m_sPreSum.rdResultRSS_E) - rs.rdResultRSS_E;
                    this.m_sAvgResults.sAvg.rdResultRSS_E = this.m_sAddedPreSum.rdResultRSS_E * (this.m_rdCIBCyclusTime / ((double) this.m_sAvgResults.nTProgress));
                    this.m_sAddedPreSum.rdResultRSS_H = (this.m_sAddedPreSum.rdResultRSS_H + this.m_sPreSum.rdResultRSS_H) - rs.rdResultRSS_H;
                    this.m_sAvgResults.sAvg.rdResultRSS_H = this.m_sAddedPreSum.rdResultRSS_H * (this.m_rdCIBCyclusTime / ((double) this.m_sAvgResults.nTProgress));
                }
                if (this.m_CProbeDataResp.ConnectionType != Jalvanor.Constants.NBM.teNBM.CONN_NBASE32)
                {
                    // sMaxAvg keeps the highest sliding average since the last ResetAvg.
                    this.CalcMax(this.m_sAvgResults.sAvg.rdResultRSS, ref this.m_sAvgResults.sMaxAvg.rdResultRSS);
                }
                else
                {
                    this.CalcMax(this.m_sAvgResults.sAvg.rdResultRSS_S, ref this.m_sAvgResults.sMaxAvg.rdResultRSS_S);
                    this.CalcMax(this.m_sAvgResults.sAvg.rdResultRSS_E, ref this.m_sAvgResults.sMaxAvg.rdResultRSS_E);
                    this.CalcMax(this.m_sAvgResults.sAvg.rdResultRSS_H, ref this.m_sAvgResults.sMaxAvg.rdResultRSS_H);
                }
                // The block counter and presum are cleared only after the block has been queued,
                // so the next block starts from zero.
                this.m_sAvgResults.nPresumCount = 0;
                if (this.m_CProbeDataResp.ConnectionType != Jalvanor.Constants.NBM.teNBM.CONN_NBASE32)
                {
                    this.m_sPreSum.rdResultRSS = 0.0;
                }
                else
                {
                    this.m_sPreSum.rdResultRSS_S = 0.0;
                    this.m_sPreSum.rdResultRSS_E = 0.0;
                    this.m_sPreSum.rdResultRSS_H = 0.0;
                }
            }
        }

        private void CalcMax(double rdActualRSS, ref double rdRssTyp)
        {
            rdRssTyp = Math.Max(rdActualRSS, rdRssTyp);
        }

        /// <summary>
        /// Drains every queued sample. Each sample is handled under the shared lock so that a
        /// parameter change on another thread cannot land between its steps. ZeroingCheck runs
        /// after both builders have set fIntervalFinish and before the interval resets clear that
        /// flag, so a zeroing request can see the interval end in the same pass.
        /// </summary>
        private void CalcMeas()
        {
            sFLOW_VALUE_CIB sCIBVal;
            while (this.m_ValCIBQueue.Count > 0)
            {
                sCIBVal = this.m_ValCIBQueue.Dequeue();
                this.CheckLockedMeas();
                // The timer state comes from the sample itself, so whether the TCS accumulator
                // runs is decided per sample.
                this.m_fTimerRunning = sCIBVal.fTimerRunning;
                // Advances the auto-zero clock before the sample is used, so a request raised here
                // can already fire at this sample's interval end.
                this.ZeroingCalc();
                this.NewMeasDataCIB(sCIBVal);
                if (this.m_fTimerRunning)
                {
                    this.TCS_Building(this.m_sMeasData);
                }
                this.History_Building(this.m_sMeasData);
                this.ZeroingCheck();
                if (this.m_History_Value.fIntervalFinish)
                {
                    this.HistoryResetInterval();
                }
                if (this.m_TCS_Value.fIntervalFinish)
                {
                    this.TCS_ResetValue();
                }
                // Releases the lock taken at the top of this iteration; every CheckLockedMeas call
                // must be paired with this call.
                this.ResetLocekdMeas();
            }
        }

        private void CalcMin(double rdActualRSS, ref double rdRssTyp)
        {
            rdRssTyp = Math.Min(rdActualRSS, rdRssTyp);
        }

        private void CalcRss_SensorA()
        {
        }

        private void CalcRss_SensorD()
        {
        }

        /// <summary>
        /// Blocks until the shared monitor is free. The monitor is re-entrant for the owning
        /// thread, and the lock stays held until ResetLocekdMeas.
        /// </summary>
        private void CheckLockedMeas()
        {
            System.Threading.Monitor.Enter(this.m_LockMeasObj);
            this.m_fLockedMeas = true;
        }

        /// <summary>
        /// Adds one sample to the current history interval. sMeasData is a struct copy, so
        /// replacing a zeroing sample with the last valid values affects only this interval's
        /// statistics and leaves m_sMeasData unchanged. A single zeroing sample marks the whole
        /// interval as zeroed until HistoryResetInterval. Once nIntervalCount samples have been
        /// counted the point is finalised and the history event is raised. The actual-value event
        /// fires for every sample.
        /// </summary>
        private void History_Building(sFLOW_VALUE_INT sMeasData)
        {
            if (sMeasData.eZeroFlag == Jalvanor.Constants.NBM.teNBM.MEAS_FLOW_ZERO_VAL)
            {
                sMeasData.sSensorResults.rdResultRSS = this.m_History_OldValidValue.sSensorResults.rdResultRSS;
                sMeasData.sSensorResults.rdResultRSS_S = this.m_History_OldValidValue.sSensorResults.rdResultRSS_S;
                sMeasData.sSensorResults.rdResultRSS_E = this.m_History_OldValidValue.sSensorResults.rdResultRSS_E;
                sMeasData.sSensorResults.rdResultRSS_H = this.m_History_OldValidValue.sSensorResults.rdResultRSS_H;
                this.m_sZeroingVal.fZeroInterval_History = true;
            }
            else
            {
                this.m_History_OldValidValue.sSensorResults.rdResultRSS = sMeasData.sSensorResults.rdResultRSS;
                this.m_History_OldValidValue.sSensorResults.rdResultRSS_S = sMeasData.sSensorResults.rdResultRSS_S;
                this.m_History_OldValidValue.sSensorResults.rdResultRSS_E = sMeasData.sSensorResults.rdResultRSS_E;
                this.m_History_OldValidValue.sSensorResults.rdResultRSS_H = sMeasData.sSensorResults.rdResultRSS_H;
            }
            if (this.m_sZeroingVal.fZeroInterval_History)
            {
                this.m_History_Value.eZeroFlag = Jalvanor.Constants.NBM.teNBM.Dataset_field_strength_zero;
            }
            else
            {
                this.m_History_Value.eZeroFlag = Jalvanor.Constants.NBM.teNBM.NULL;
            }
            // Interval min, max and average are only kept for single-RSS probes; NBASE32 intervals
            // report only flags and GPS.
            if (this.m_CProbeDataResp.ConnectionType != Jalvanor.Constants.NBM.teNBM.CONN_NBASE32)
            {
                this.CalcMin(sMeasData.sSensorResults.rdResultRSS, ref this.m_History_Value.sValMin.rdResultRSS);
                this.CalcMax(sMeasData.sSensorResults.rdResultRSS, ref this.m_History_Value.sValMax.rdResultRSS);
                this.CalcAvg(sMeasData.sSensorResults.rdResultRSS, ref this.m_History_Value.sValAvg.rdResultRSS, this.m_History_Value.nActIntervalCount);
            }
            // nActIntervalCount starts at 1, so an interval ends on the sample where the count
            // equals nIntervalCount; with nIntervalCount 0 or 1, every sample ends an interval.
            if (this.m_History_Value.nActIntervalCount < this.m_History_Value.nIntervalCount)
            {
                this.m_History_Value.nActIntervalCount++;
                this.History_SetNewDataTemp();
            }
            else
            {
                this.History_SetNewData();
                this.OnMeasFlowNewHistoryData();
            }
            this.OnMeasFlowNewActData(this.m_sHST_DATA.rfRssAct);
        }

        /// <summary>
        /// Finalises a history point. It marks the interval finished so that CalcMeas resets it
        /// after ZeroingCheck has run, and advances the sub index, which is capped once it reaches
        /// the history buffer size of 200.
        /// </summary>
        private void History_SetNewData()
        {
            this.History_SetNewDataTemp();
            this.m_History_Value.nActSubInd++;
            if (this.m_History_Value.nActSubInd >= 200)
            {
                this.m_History_Value.nActSubInd = 0xc9;
            }
            this.m_History_Value.fIntervalFinish = true;
        }

        /// <summary>
        /// Builds a fresh CSubDatasetHST on every call, so an object already handed out by
        /// GetSubDataSetHST is never changed afterwards. The header takes the current averaging
        /// progress, the local time and the latest GPS fix. The RSS fields are filled only for
        /// non-NBASE32 probes; for NBASE32 they keep their previous values.
        /// </summary>
        private void History_SetNewDataTemp()
        {
            this.m_CSubHST = new CSubDatasetHST();
            this.m_CSubHST.ZeroingFlag = this.m_History_Value.eZeroFlag;
            this.m_CSubHST.GPSFlag = this.m_sMeasData.sGPSVal.eGPSFlag;
            this.m_CSubHST.GPSLatitude = this.m_sMeasData.sGPSVal.rdGPSLatitude;
            this.m_CSubHST.GPSLongitude = this.m_sMeasData.sGPSVal.rdGPSLongitude;
            this.m_CSubHST.GPSAltitude = this.m_sMeasData.sGPSVal.rfGPSAltitude;
            this.m_sHST_DATA.nAvgProgress = this.m_sAvgResults.nTreset;
            this.m_sHST_DATA.StoringDateTime = DateTime.Now;
            this.m_sHST_DATA.sGPSVal = this.m_sMeasData.sGPSVal;
            if (this.m_CProbeDataResp.ConnectionType != Jalvanor.Constants.NBM.teNBM.CONN_NBASE32)
            {
                // Any result type other than the four listed stores 0 as the real-time value.
                switch (this.m_eResultTyp)
                {
                    case Jalvanor.Constants.NBM.teNBM.MEAS_TIME_RT:
                        this.m_sHST_DATA.rfRssRT = (float) (this.m_sMeasData.sSensorResults.rdResultRSS * this.m_rfExporsureFact);
                        break;

                    case Jalvanor.Constants.NBM.teNBM.MEAS_TIME_AVG:
                        this.m_sHST_DATA.rfRssRT = (float) (this.m_sAvgResults.sAvg.rdResultRSS * this.m_rfExporsureFact);
                        break;

                    case Jalvanor.Constants.NBM.teNBM.MEAS_TIME_MAX:
                        this.m_sHST_DATA.rfRssRT = (float) (this.m_sMeasData.sMax.rdResultRSS * this.m_rfExporsureFact);
                        break;

                    case Jalvanor.Constants.NBM.teNBM.MEAS_TIME_MAXAVG:
                        this.m_sHST_DATA.rfRssRT = (float) (this.m_sAvgResults.sMaxAvg.rdResultRSS * this.m_rfExporsureFact);
                        break;

                    default:
                        this.m_sHST_DATA.rfRssRT = 0f;
                        break;
                }
                this.m_sHST_DATA.rfRssAct = (float) (this.m_sMeasData.sSensorResults.rdResultRSS * this.m_rfExporsureFact);
                this.m_sHST_DATA.nCurrentSegment = this.m_History_Value.nActIntervalCount;
                this.m_CSubHST.RssMin = ((float) this.m_History_Value.sValMin.rdResultRSS) * this.m_rfExporsureFact;
                this.m_CSubHST.RssMax = ((float) this.m_History_Value.sValMax.rdResultRSS) * this.m_rfExporsureFact;
                this.m_CSubHST.RssAvg = ((float) this.m_History_Value.sValAvg.rdResultRSS) * this.m_rfExporsureFact;
            }
        }

        /// <summary>
        /// Starts a new history interval. The last valid value is cleared only at the start of a
        /// history run (sub index 0), so zeroing samples at the very beginning report 0, while
        /// later intervals carry over the last real value. Min starts at double.MaxValue and max at
        /// 0 so the first sample sets both, and a count of 1 makes the first CalcAvg return the
        /// sample itself.
        /// </summary>
        private void HistoryResetInterval()
        {
            if (this.m_History_Value.nActSubInd == 0)
            {
                this.m_History_OldValidValue.sSensorResults.rdResultRSS = 0.0;
                this.m_History_OldValidValue.sSensorResults.rdResultRSS_E = 0.0;
                this.m_History_OldValidValue.sSensorResults.rdResultRSS_H = 0.0;
                this.m_History_OldValidValue.sSensorResults.rdResultRSS_S = 0.0;
            }
            this.m_History_Value.sValMin.rdResultRSS = double.MaxValue;
            this.m_History_Value.sValMin.rdResultRSS_S = double.MaxValue;
            this.m_History_Value.sValMin.rdResultRSS_E = double.MaxValue;
            this.m_History_Value.sValMin.rdResultRSS_H = double.MaxValue;
            this.m_History_Value.sValMax.rdResultRSS = 0.0;
            this.m_History_Value.sValMax.rdResultRSS_S = 0.0;
            this.m_History_Value.sValMax.rdResultRSS_E = 0.0;
            this.m_History_Value.sValMax.rdResultRSS_H = 0.0;
            this.m_History_Value.sValAvg.rdResultRSS = 0.0;
            this.m_History_Value.sValAvg.rdResultRSS_S = 0.0;
            this.m_History_Value.sValAvg.rdResultRSS_E = 0.0;
            this.m_History_Value.sValAvg.rdResultRSS_H = 0.0;
            this.m_History_Value.fIntervalFinish = false;
            this.m_History_Value.nActIntervalCount = 1;
            this.m_sZeroingVal.fZeroInterval_History = false;
        }

        /// <summary>
        /// nAvgSpan is the number of presum blocks in one averaging window; for example, 60 s at 1
        /// Hz (block step 10 s) gives 6. SetSampleRate must run first so that m_nTimeStepForAvg is
        /// set. All running average state is then cleared.
        /// </summary>
        private void InitAvg(int nTAvg)
        {
            this.m_sAvgResults.nTavg = nTAvg;
            this.m_sAvgResults.nAvgSpan = this.m_sAvgResults.nTavg / this.m_nTimeStepForAvg;
            this.ResetAvg();
        }

        private void MeasInit()
        {
        }

        private void MeasZero()
        {
        }

        /// <summary>
        /// Copies GPS and the zero flag for every sample. Samples flagged as zeroing values keep
        /// the previous sensor results and skip NormalMeasurement, so min, max and the sliding
        /// average ignore them. The meaning of rdResult1..3 depends on the connection type: three
        /// axes for virtual probes, one RSS value for NBASE30/31, and E and H for NBASE32, each
        /// multiplied by the correction factor.
        /// </summary>
        private void NewMeasDataCIB(sFLOW_VALUE_CIB sCIB_Results)
        {
            this.m_sMeasData.sGPSVal = sCIB_Results.sGPSVal;
            this.m_sMeasData.eZeroFlag = sCIB_Results.eZeroFlag;
            if (sCIB_Results.eZeroFlag != Jalvanor.Constants.NBM.teNBM.MEAS_FLOW_ZERO_VAL)
            {
                switch (this.m_CProbeDataResp.ConnectionType)
                {
                    case Jalvanor.Constants.NBM.teNBM.CONN_VIRTUAL:
                        this.m_sMeasData.sSensorResults.rdResultX = sCIB_Results.rdResult1 * this.m_rdKorrFact;
                        this.m_sMeasData.sSensorResults.rdResultY = sCIB_Results.rdResult2 * this.m_rdKorrFact;
                        this.m_sMeasData.sSensorResults.rdResultZ = sCIB_Results.rdResult3 * this.m_rdKorrFact;
                        break;

                    case Jalvanor.Constants.NBM.teNBM.CONN_NBASE30:
                    case Jalvanor.Constants.NBM.teNBM.CONN_NBASE31:
                        this.m_sMeasData.sSensorResults.rdResultRSS = sCIB_Results.rdResult1 * this.m_rdKorrFact;
                        break;

                    case Jalvanor.Constants.NBM.teNBM.CONN_NBASE32:
                        this.m_sMeasData.sSensorResults.rdResultRSS_E = sCIB_Results.rdResult1 * this.m_rdKorrFact;
                        this.m_sMeasData.sSensorResults.rdResultRSS_H = sCIB_Results.rdResult2 * this.m_rdKorrFact;
                        break;
                }
                this.NormalMeasurement();
            }
        }

        /// <summary>
        /// Derives the combined values. Virtual probes sum X, Y and Z into RSS, and NBASE32 probes
        /// take S as the square root of E times H. It then updates min and max since the last
        /// ResetMinMax and feeds the sliding average.
        /// </summary>
        private void NormalMeasurement()
        {
            switch (this.m_CProbeDataResp.ConnectionType)
            {
                case Jalvanor.Constants.NBM.teNBM.CONN_VIRTUAL:
                    this.m_sMeasData.sSensorResults.rdResultRSS = (this.m_sMeasData.sSensorResults.rdResultX + this.m_sMeasData.sSensorResults.rdResultY) + this.m_sMeasData.sSensorResults.rdResultZ;
                    this.CalcMin(this.m_sMeasData.sSensorResults.rdResultRSS, ref this.m_sMeasData.sMin.rdResultRSS);
                    this.CalcMax(this.m_sMeasData.sSensorResults.rdResultRSS, ref this.m_sMeasData.sMax.rdResultRSS);
                    break;

                case Jalvanor.Constants.NBM.teNBM.CONN_NBASE30:
                case Jalvanor.Constants.NBM.teNBM.CONN_NBASE31:
                    this.CalcMin(this.m_sMeasData.sSensorResults.rdResultRSS, ref this.m_sMeasData.sMin.rdResultRSS);
                    this.CalcMax(this.m_sMeasData.sSensorResults.rdResultRSS, ref this.m_sMeasData.sMax.rdResultRSS);
                    break;

                case Jalvanor.Constants.NBM.teNBM.CONN_NBASE32:
                    this.m_sMeasData.sSensorResults.rdResultRSS_S = Math.Sqrt(this.m_sMeasData.sSensorResults.rdResultRSS_E * this.m_sMeasData.sSensorResults.rdResultRSS_H);
                    this.CalcMin(this.m_sMeasData.sSensorResults.rdResultRSS_E, ref this.m_sMeasData.sMin.rdResultRSS_E);
                    this.CalcMin(this.m_sMeasData.sSensorResults.rdResultRSS_H, ref this.m_sMeasData.sMin.rdResultRSS_H);
                    this.CalcMin(this.m_sMeasData.sSensorResults.rdResultRSS_S, ref this.m_sMeasData.sMin.rdResultRSS_S);
                    this.CalcMax(this.m_sMeasData.sSensorResults.rdResultRSS_E, ref this.m_sMeasData.sMax.rdResultRSS_E);
                    this.CalcMax(this.m_sMeasData.sSensorResults.rdResultRSS_H, ref this.m_sMeasData.sMax.rdResultRSS_H);
                    this.CalcMax(this.m_sMeasData.sSensorResults.rdResultRSS_S, ref this.m_sMeasData.sMax.rdResultRSS_S);
                    break;
            }
            this.CalcGeneralAvg();
        }

        /// <summary>
        /// The four On... methods raise their event only when a handler is attached; the three
        /// without a value pass EventArgs.Empty.
        /// </summary>
        private void OnMeasCmdZeroing()
        {
            if (this.MeasFlowCmdZeroing != null)
            {
                this.MeasFlowCmdZeroing(EventArgs.Empty);
            }
        }

        private void OnMeasFlowNewActData(float rfActValue)
        {
            if (this.MeasFlowNewActData != null)
            {
                this.MeasFlowNewActData(rfActValue);
            }
        }

        private void OnMeasFlowNewHistoryData()
        {
            if (this.MeasFlowNewHistoryData != null)
            {
                this.MeasFlowNewHistoryData(EventArgs.Empty);
            }
        }

        private void OnMeasFlowNewTimerData()
        {
            if (this.MeasFlowNewTimerData != null)
            {
                this.MeasFlowNewTimerData(EventArgs.Empty);
            }
        }

        /// <summary>
        /// Drops queued samples and all average and min/max state, and marks the timer as stopped;
        /// history and TCS intervals are left untouched.
        /// </summary>
        private void ResetAll()
        {
            this.m_ValCIBQueue.Clear();
            this.m_ValAvgQueue.Clear();
            this.ResetAvg();
            this.ResetMinMax();
            this.m_fTimerRunning = false;
        }

        /// <summary>
        /// Clears the averaging queue and every running sum, so the next average starts from an
        /// empty window with nTreset 0.
        /// </summary>
        private void ResetAvg()
        {
            this.m_ValAvgQueue.Clear();
            this.m_sAvgResults.nPresumCount = 0;
            this.m_sAvgResults.nTreset = 0;
            this.m_sPreSum.rdResultRSS = 0.0;
            this.m_sPreSum.rdResultRSS_S = 0.0;
            this.m_sPreSum.rdResultRSS_E = 0.0;
            this.m_sPreSum.rdResultRSS_H = 0.0;
            this.m_sAddedPreSum.rdResultRSS = 0.0;
            this.m_sAddedPreSum.rdResultRSS_S = 0.0;
            this.m_sAddedPreSum.rdResultRSS_E = 0.0;
            this.m_sAddedPreSum.rdResultRSS_H = 0.0;
            this.m_sAvgResults.nTProgress = 0;
            this.m_sAvgResults.sAvg.rdResultRSS = 0.0;
            this.m_sAvgResults.sAvg.rdResultRSS_S = 0.0;
            this.m_sAvgResults.sAvg.rdResultRSS_E = 0.0;
            this.m_sAvgResults.sAvg.rdResultRSS_H = 0.0;
            this.m_sAvgResults.sMaxAvg.rdResultRSS = 0.0;
            this.m_sAvgResults.sMaxAvg.rdResultRSS_S = 0.0;
            this.m_sAvgResults.sMaxAvg.rdResultRSS_E = 0.0;
            this.m_sAvgResults.sMaxAvg.rdResultRSS_H = 0.0;
        }

        private void ResetLocekdMeas()
        {
            this.m_fLockedMeas = false;
            System.Threading.Monitor.Exit(this.m_LockMeasObj);
        }

        /// <summary>
        /// The min values start at 99999 rather than double.MaxValue, so samples above that value
        /// never lower the minimum.
        /// </summary>
        private void ResetMinMax()
        {
            this.m_sMeasData.sMin.rdResultRSS = 99999.0;
            this.m_sMeasData.sMin.rdResultRSS_S = 99999.0;
            this.m_sMeasData.sMin.rdResultRSS_E = 99999.0;
            this.m_sMeasData.sMin.rdResultRSS_H = 99999.0;
            this.m_sMeasData.sMax.rdResultRSS = 0.0;
            this.m_sMeasData.sMax.rdResultRSS_S = 0.0;
            this.m_sMeasData.sMax.rdResultRSS_E = 0.0;
            this.m_sMeasData.sMax.rdResultRSS_H = 0.0;
        }

        /// <summary>
        /// The public setters take the shared lock so they cannot run in the middle of a sample
        /// being processed.
        /// </summary>
        public void Set_AvgTime(int nAvgSec)
        {
            this.CheckLockedMeas();
            this.InitAvg(nAvgSec);
            this.ResetLocekdMeas();
        }

        public void Set_ResultTyp(Jalvanor.Constants.NBM.teNBM eResultTyp)
        {
            this.CheckLockedMeas();
            this.m_eResultTyp = eResultTyp;
            this.ResetLocekdMeas();
        }

        /// <summary>
        /// Recomputes the correction factor from probe part A for non-NBASE32 probes; NBASE32
        /// probes keep 1.0. The local copy of ProbePartA is passed by ref because
        /// CalcCorrectionFact takes that parameter by reference. The history run is restarted so
        /// that no interval mixes old and new scaling.
        /// </summary>
        public void SetFreqCorr(Jalvanor.Constants.NBM.teNBM eFreqCorr, double rdFreq)
        {
            this.CheckLockedMeas();
            this.m_rdKorrFact = 1.0;
            if (this.m_CProbeDataResp.ConnectionType != Jalvanor.Constants.NBM.teNBM.CONN_NBASE32)
            {
                Jalvanor.DeviceCommunication.NBM.CProbeDataResp.CProbePart probePartA = this.m_CProbeDataResp.ProbePartA;
                this.CalcCorrectionFact(eFreqCorr, rdFreq, ref probePartA, ref this.m_rdKorrFact);
                this.StartHistoryMeas();
            }
            this.StartHistoryMeas();
            this.ResetLocekdMeas();
        }

        /// <summary>
        /// Converts a time scale in seconds into samples per history point so that 200 points cover
        /// the scale; for example, 600 s at 2 Hz gives 1200 / 200 = 6. The integer division rounds
        /// down, for example 60 s at 1 Hz gives 0. Set the sample rate first.
        /// </summary>
        public void SetHistory_TimeScale(int nTimeScale)
        {
            this.CheckLockedMeas();
            this.m_History_Value.nIntervalCount = (nTimeScale * this.m_nSampleRateLiveMeas_Hz) / 200;
            this.StartHistoryMeas();
            this.ResetLocekdMeas();
        }

        /// <summary>
        /// Derives all timing values from the rate in Hz. For example, 2 Hz gives a cycle time of
        /// 0.5 s, a block step of (int)5.0 = 5 s, a maximum average time of 900 * 5 = 4500 s and
        /// 500 ms per sample for the zeroing clock.
        /// </summary>
        public int SetSampleRate
        {
            set
            {
                this.CheckLockedMeas();
                this.m_nSampleRateLiveMeas_Hz = value;
                double rdCycleTime = ((double) 1) / ((double) this.m_nSampleRateLiveMeas_Hz);
                this.m_rdCIBCyclusTime = rdCycleTime;
                this.m_nTimeStepForAvg = (int) (10.0 * this.m_rdCIBCyclusTime);
                this.m_nMaxAvgTime = 0x384 * this.m_nTimeStepForAvg;
                this.SetSampleRate_ms = (int) (rdCycleTime * 1000.0);
                this.ResetLocekdMeas();
            }
        }

        private int SetSampleRate_ms
        {
            set
            {
                this.m_nSampleRateLiveMeas_ms = value;
            }
        }

        /// <summary>
        /// Must be called before any sample or setter that reads m_CProbeDataResp. It resets all
        /// averaging state and the history run. Shaped probes get an exposure factor of 100 /
        /// RefEFieldStrength squared, for example 0.25 for a reference of 20; all other probes
        /// report unscaled values.
        /// </summary>
        public void SetProbeData(CProbeDataResp CProbeDataResp)
        {
            this.CheckLockedMeas();
            this.ResetAll();
            this.m_CProbeDataResp = CProbeDataResp;
            if (this.m_CProbeDataResp.IsShapedProbe)
            {
                this.m_rfExporsureFact = 100f / (this.m_CProbeDataResp.RefEFieldStrength * this.m_CProbeDataResp.RefEFieldStrength);
            }
            else
            {
                this.m_rfExporsureFact = 1f;
            }
            this.StartHistoryMeas();
            this.ResetLocekdMeas();
        }

        /// <summary>
        /// Sub index 0 makes HistoryResetInterval also clear the last valid value.
        /// </summary>
        private void StartHistoryMeas()
        {
            this.m_History_Value.nActSubInd = 0;
            this.HistoryResetInterval();
        }

        /// <summary>
        /// Starts a new TCS run: sub index 0 and a fresh interval with the last valid value
        /// cleared.
        /// </summary>
        public void StartTimerMeas()
        {
            this.m_TCS_Value.nActSubInd = 0;
            this.TCS_ResetValue();
        }

        /// <summary>
        /// TCS counterpart of History_Building, fed only while the sample's timer flag is set. It
        /// keeps the most recent GPS fix for the record. When nIntervalCount samples have been
        /// counted it builds the T1 record and raises the timer event. Unlike history, no
        /// intermediate record is built per sample.
        /// </summary>
        private void TCS_Building(sFLOW_VALUE_INT sMeasData)
        {
            if (sMeasData.eZeroFlag == Jalvanor.Constants.NBM.teNBM.MEAS_FLOW_ZERO_VAL)
            {
                sMeasData.sSensorResults.rdResultRSS = this.m_TCS_OldValidValue.sSensorResults.rdResultRSS;
                sMeasData.sSensorResults.rdResultRSS_S = this.m_TCS_OldValidValue.sSensorResults.rdResultRSS_S;
                sMeasData.sSensorResults.rdResultRSS_E = this.m_TCS_OldValidValue.sSensorResults.rdResultRSS_E;
                sMeasData.sSensorResults.rdResultRSS_H = this.m_TCS_OldValidValue.sSensorResults.rdResultRSS_H;
                this.m_sZeroingVal.fZeroInterval_TCS = true;
            }
            else
            {
                this.m_TCS_OldValidValue.sSensorResults.rdResultRSS = sMeasData.sSensorResults.rdResultRSS;
                this.m_TCS_OldValidValue.sSensorResults.rdResultRSS_S = sMeasData.sSensorResults.rdResultRSS_S;
                this.m_TCS_OldValidValue.sSensorResults.rdResultRSS_E = sMeasData.sSensorResults.rdResultRSS_E;
                this.m_TCS_OldValidValue.sSensorResults.rdResultRSS_H = sMeasData.sSensorResults.rdResultRSS_H;
            }
            if (this.m_sZeroingVal.fZeroInterval_TCS)
            {
                this.m_TCS_Value.eZeroFlag = Jalvanor.Constants.NBM.teNBM.Dataset_field_strength_zero;
            }
            else
            {
                this.m_TCS_Value.eZeroFlag = Jalvanor.Constants.NBM.teNBM.NULL;
            }
            if (this.m_CProbeDataResp.ConnectionType != Jalvanor.Constants.NBM.teNBM.CONN_NBASE32)
            {
                this.CalcMin(sMeasData.sSensorResults.rdResultRSS, ref this.m_TCS_Value.sValMin.rdResultRSS);
                this.CalcMax(sMeasData.sSensorResults.rdResultRSS, ref this.m_TCS_Value.sValMax.rdResultRSS);
                this.CalcAvg(sMeasData.sSensorResults.rdResultRSS, ref this.m_TCS_Value.sValAvg.rdResultRSS, this.m_TCS_Value.nActIntervalCount);
            }
            this.m_TCS_Value.sGPSVal = sMeasData.sGPSVal;
            if (this.m_TCS_Value.nActIntervalCount < this.m_TCS_Value.nIntervalCount)
            {
                this.m_TCS_Value.nActIntervalCount++;
            }
            else
            {
                this.TCS_SetNewData();
                this.OnMeasFlowNewTimerData();
            }
        }

        /// <summary>
        /// Once the timer stops, TCS intervals no longer complete, so a zeroing request waiting on
        /// one is moved to the next history interval end.
        /// </summary>
        public void StopTimerMeas()
        {
            if (this.m_sZeroingVal.eZeroFlag == teCIB_ZERO_FLAG.DO_ZERO_WAIT_FOR_TCS_INTERVAL_FINISH)
            {
                this.m_sZeroingVal.eZeroFlag = teCIB_ZERO_FLAG.DO_ZERO_WAIT_FOR_HISTORY_INTERVAL_FINISH;
            }
        }

        /// <summary>
        /// Same reset as HistoryResetInterval, applied to the TCS accumulator and its zero-interval
        /// flag.
        /// </summary>
        private void TCS_ResetValue()
        {
            if (this.m_TCS_Value.nActSubInd == 0)
            {
                this.m_TCS_OldValidValue.sSensorResults.rdResultRSS = 0.0;
                this.m_TCS_OldValidValue.sSensorResults.rdResultRSS_E = 0.0;
                this.m_TCS_OldValidValue.sSensorResults.rdResultRSS_H = 0.0;
                this.m_TCS_OldValidValue.sSensorResults.rdResultRSS_S = 0.0;
            }
            this.m_TCS_Value.sValMin.rdResultRSS = double.MaxValue;
            this.m_TCS_Value.sValMin.rdResultRSS_S = double.MaxValue;
            this.m_TCS_Value.sValMin.rdResultRSS_E = double.MaxValue;
            this.m_TCS_Value.sValMin.rdResultRSS_H = double.MaxValue;
            this.m_TCS_Value.sValMax.rdResultRSS = 0.0;
            this.m_TCS_Value.sValMax.rdResultRSS_S = 0.0;
            this.m_TCS_Value.sValMax.rdResultRSS_E = 0.0;
            this.m_TCS_Value.sValMax.rdResultRSS_H = 0.0;
            this.m_TCS_Value.sValAvg.rdResultRSS = 0.0;
            this.m_TCS_Value.sValAvg.rdResultRSS_S = 0.0;
            this.m_TCS_Value.sValAvg.rdResultRSS_E = 0.0;
            this.m_TCS_Value.sValAvg.rdResultRSS_H = 0.0;
            this.m_TCS_Value.fIntervalFinish = false;
            this.m_TCS_Value.nActIntervalCount = 1;
            this.m_sZeroingVal.fZeroInterval_TCS = false;
        }

        /// <summary>
        /// Builds a new CSubDatasetT1 only at the end of an interval. RSS statistics are filled for
        /// non-NBASE32 probes only. The sub index is advanced without a cap, and the interval is
        /// marked finished so that CalcMeas resets it after ZeroingCheck.
        /// </summary>
        private void TCS_SetNewData()
        {
            this.m_CSubT1 = new CSubDatasetT1();
            this.m_CSubT1.ZeroingFlag = this.m_TCS_Value.eZeroFlag;
            this.m_CSubT1.GPSFlag = this.m_TCS_Value.sGPSVal.eGPSFlag;
            this.m_CSubT1.GPSLatitude = this.m_TCS_Value.sGPSVal.rdGPSLatitude;
            this.m_CSubT1.GPSLongitude = this.m_TCS_Value.sGPSVal.rdGPSLongitude;
            this.m_CSubT1.GPSAltitude = this.m_TCS_Value.sGPSVal.rfGPSAltitude;
            if (this.m_CProbeDataResp.ConnectionType != Jalvanor.Constants.NBM.teNBM.CONN_NBASE32)
            {
                this.m_CSubT1.RssMin = ((float) this.m_TCS_Value.sValMin.rdResultRSS) * this.m_rfExporsureFact;
                this.m_CSubT1.RssMax = ((float) this.m_TCS_Value.sValMax.rdResultRSS) * this.m_rfExporsureFact;
                this.m_CSubT1.RssAvg = ((float) this.m_TCS_Value.sValAvg.rdResultRSS) * this.m_rfExporsureFact;
            }
            this.m_TCS_Value.nActSubInd++;
            this.m_TCS_Value.fIntervalFinish = true;
        }

        /// <summary>
        /// Adds one sample period to the auto-zero clock. When the configured interval is reached,
        /// it restarts the clock and requests zeroing at the next TCS interval end if the timer
        /// runs, otherwise at the next history interval end. For example, 60 s auto-zero at 500 ms
        /// per sample triggers every 120 samples.
        /// </summary>
        private void ZeroingCalc()
        {
            if (this.m_sZeroingVal.fAutoZero)
            {
                this.m_sZeroingVal.nActZeroInterval_ms += this.m_nSampleRateLiveMeas_ms;
                if (this.m_sZeroingVal.nActZeroInterval_ms >= this.m_sZeroingVal.nZeroInterval_ms)
                {
                    this.m_sZeroingVal.nActZeroInterval_ms = 0;
                    if (this.m_fTimerRunning)
                    {
                        this.m_sZeroingVal.eZeroFlag = teCIB_ZERO_FLAG.DO_ZERO_WAIT_FOR_TCS_INTERVAL_FINISH;
                    }
                    else
                    {
                        this.m_sZeroingVal.eZeroFlag = teCIB_ZERO_FLAG.DO_ZERO_WAIT_FOR_HISTORY_INTERVAL_FINISH;
                    }
                }
            }
        }

        /// <summary>
        /// Reads the auto-zero interval in seconds from application settings and converts it to
        /// milliseconds; 0 or less disables auto-zero. With fChangeParam a zeroing request is
        /// queued at once, targeted like the automatic one; without it any pending request is
        /// cancelled.
        /// </summary>
        public void ZeroingIni(bool fChangeParam)
        {
            this.m_sZeroingVal.fZeroInterval_TCS = false;
            if (CApplicationSettings.LiveMeasAutoZeroInterval > 0)
            {
                this.m_sZeroingVal.nZeroInterval_ms = CApplicationSettings.LiveMeasAutoZeroInterval * 0x3e8;
                this.m_sZeroingVal.nActZeroInterval_ms = 0;
                this.m_sZeroingVal.fAutoZero = true;
            }
            else
            {
                this.m_sZeroingVal.nActZeroInterval_ms = 0;
                this.m_sZeroingVal.fAutoZero = false;
            }
            if (fChangeParam)
            {
                if (this.m_fTimerRunning)
                {
                    this.m_sZeroingVal.eZeroFlag = teCIB_ZERO_FLAG.DO_ZERO_WAIT_FOR_TCS_INTERVAL_FINISH;
                }
                else
                {
                    this.m_sZeroingVal.eZeroFlag = teCIB_ZERO_FLAG.DO_ZERO_WAIT_FOR_HISTORY_INTERVAL_FINISH;
                }
            }
            else
            {
                this.m_sZeroingVal.eZeroFlag = teCIB_ZERO_FLAG.NO_ZERO;
            }
        }

        /// <summary>
        /// The flag is cleared before the event is raised, so each request produces exactly one
        /// zeroing command.
        /// </summary>
        private void ZeroingCheck()
        {
            if ((this.m_sZeroingVal.eZeroFlag == teCIB_ZERO_FLAG.DO_ZERO_WAIT_FOR_HISTORY_INTERVAL_FINISH) && this.m_History_Value.fIntervalFinish)
            {
                this.m_sZeroingVal.eZeroFlag = teCIB_ZERO_FLAG.NO_ZERO;
                this.OnMeasCmdZeroing();
            }
            if ((this.m_sZeroingVal.eZeroFlag == teCIB_ZERO_FLAG.DO_ZERO_WAIT_FOR_TCS_INTERVAL_FINISH) && this.m_TCS_Value.fIntervalFinish)
            {
                this.m_sZeroingVal.eZeroFlag = teCIB_ZERO_FLAG.NO_ZERO;
                this.OnMeasCmdZeroing();
            }
        }

        /// <summary>
        /// Manual zeroing request, deferred to the end of the current TCS interval while the timer
        /// runs, otherwise to the end of the current history interval.
        /// </summary>
        public void ZeroingManSet()
        {
            if (this.m_fTimerRunning)
            {
                this.m_sZeroingVal.eZeroFlag = teCIB_ZERO_FLAG.DO_ZERO_WAIT_FOR_TCS_INTERVAL_FINISH;
            }
            else
            {
                this.m_sZeroingVal.eZeroFlag = teCIB_ZERO_FLAG.DO_ZERO_WAIT_FOR_HISTORY_INTERVAL_FINISH;
            }
        }

        /// <summary>
        /// Entry point for each sample. A stop-flagged sample only clears the timer state and is
        /// not queued. bFirstMeas clears queues, averages and min/max before the sample is added.
        /// Processing then runs synchronously on the calling thread.
        /// </summary>
        public void GetMeasDataCIB(ref sFLOW_VALUE_CIB sFlowVal, bool bFirstMeas)
        {
            if (sFlowVal.eStopFlag == Jalvanor.Constants.NBM.teNBM.CONTROL_STOP)
            {
                this.m_fTimerRunning = false;
            }
            else
            {
                if (bFirstMeas)
                {
                    this.ResetAll();
                }
                this.m_ValCIBQueue.EnqueueNoExecption(sFlowVal);
                this.m_nDataInd--;
                if (this.m_nDataInd <= 0)
                {
                    this.CalcMeas();
                    this.m_nDataInd = 1;
                }
            }
        }

        /// <summary>
        /// Hands out the last built history object and a copy of the header struct; later samples
        /// replace the field with a new object instead of modifying the one returned.
        /// </summary>
        public void GetSubDataSetHST(ref CSubDatasetHST subHST, out sDATA_HISTORY_HEADER_TEMP sHST_DATA)
        {
            subHST = this.m_CSubHST;
            sHST_DATA = this.m_sHST_DATA;
        }

        /// <summary>
        /// The sub index has already been advanced by TCS_SetNewData when the timer event fires.
        /// </summary>
        public void GetSubDataSetT1(ref CSubDatasetT1 subT1, out int nTimerSubInd)
        {
            nTimerSubInd = this.m_TCS_Value.nActSubInd;
            subT1 = this.m_CSubT1;
        }

        /// <summary>
        /// Samples per TCS interval, with the same end rule as the history count in
        /// History_Building.
        /// </summary>
        public void TCSParam_Set(int nIntervalCount)
        {
            this.m_TCS_Value.nIntervalCount = nIntervalCount;
        }

        private int Data_ZeroTime
        {
            set
            {
                this.m_nData_ZeroTime = value;
            }
        }

        /// <summary>
        /// Per-sample history header: storage time, position within the current interval, averaging
        /// progress, scaled actual and result-type values, and GPS.
        /// </summary>
        public struct sDATA_HISTORY_HEADER_TEMP
        {
            public DateTime StoringDateTime;
            public int nCurrentSegment;
            public int nAvgProgress;
            public float rfRssAct;
            public float rfRssRT;
            public CMeasFlow.sVALUE_GPS sGPSVal;
        }

        /// <summary>
        /// One raw sample as delivered by the device; how rdResult1..3 are read depends on the
        /// probe connection type.
        /// </summary>
        public struct sFLOW_VALUE_CIB
        {
            public double rdResult1;
            public double rdResult2;
            public double rdResult3;
            public Jalvanor.Constants.NBM.teNBM eStopFlag;
            public Jalvanor.Constants.NBM.teNBM eZeroFlag;
            public CMeasFlow.sVALUE_GPS sGPSVal;
            public bool fTimerRunning;
        }

        public struct sVALUE_GPS
        {
            public Jalvanor.Constants.NBM.teNBM eGPSConnected;
            public Jalvanor.Constants.NBM.teNBM eGPSFlag;
            public double rdGPSLatitude;
            public double rdGPSLongitude;
            public float rfGPSAltitude;
        }

        /// <summary>
        /// States of a zeroing request: none, or waiting for the end of a history or TCS interval
        /// before MeasFlowCmdZeroing is raised.
        /// </summary>
        public enum teCIB_ZERO_FLAG
        {
            NO_ZERO,
            DO_ZERO_WAIT_FOR_HISTORY_INTERVAL_FINISH,
            DO_ZERO_WAIT_FOR_TCS_INTERVAL_FINISH
        }

        /// <summary>
        /// State of the sliding average: samples in the current block, configured and elapsed
        /// seconds, window length in blocks, and the current and highest average.
        /// </summary>
        private struct sAVG_RESULT
        {
            public int nPresumCount;
            public int nTavg;
            public int nAvgSpan;
            public int nTreset;
            public int nTProgress;
            public CMeasFlow.sVALUE_CALC_RES sAvg;
            public CMeasFlow.sVALUE_CALC_RES sMaxAvg;
        }

        private struct sFLOW_VALUE_INT
        {
            public CMeasFlow.sVALUE_GPS sGPSVal;
            public CMeasFlow.sVALUE_SENS_RES sSensorResults;
            public CMeasFlow.sVALUE_CALC_RES sMin;
            public CMeasFlow.sVALUE_CALC_RES sMax;
            public Jalvanor.Constants.NBM.teNBM eZeroFlag;
        }

        /// <summary>
        /// Interval accumulator used for both the TCS and the history builders; nActIntervalCount
        /// runs from 1 to nIntervalCount.
        /// </summary>
        private struct sTCS_VALUE
        {
            public CMeasFlow.sVALUE_CALC_RES sValMin;
            public CMeasFlow.sVALUE_CALC_RES sValMax;
            public CMeasFlow.sVALUE_CALC_RES sValAvg;
            public Jalvanor.Constants.NBM.teNBM eZeroFlag;
            public int nIntervalCount;
            public int nActIntervalCount;
            public int nActSubInd;
            public bool fIntervalFinish;
            public CMeasFlow.sVALUE_GPS sGPSVal;
        }

        private struct sVALUE_CALC_RES
        {
            public double rdResultRSS;
            public double rdResultRSS_S;
            public double rdResultRSS_E;
            public double rdResultRSS_H;
        }

        private struct sVALUE_SENS_RES
        {
            public double rdResultX;
            public double rdResultY;
            public double rdResultZ;
            public double rdResultRSS;
            public double rdResultRSS_S;
            public double rdResultRSS_E;
            public double rdResultRSS_H;
        }

        /// <summary>
        /// Auto-zero clock and pending request, plus per-accumulator flags that mark an interval as
        /// containing zeroing samples.
        /// </summary>
        private struct sZEROING_VAL
        {
            public int nZeroInterval_ms;
            public int nActZeroInterval_ms;
            public CMeasFlow.teCIB_ZERO_FLAG eZeroFlag;
            public bool fAutoZero;
            public bool fZeroInterval_TCS;
            public bool fZeroInterval_History;
        }
    }
}
