/*
 * Concrete chart view that keeps a fixed caption and forwards dataset, message and graph updates
 * to the inherited chart view. Hold and live entry points set the base dataset mode, then run the
 * shared change handler. Graph updates fill the inherited GraphPaneGraph through CChartHelpers,
 * then align the marker right.
 */
namespace Jalvanor.NBM_TS
{
    using Jalvanor.Datasets.NBM;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Drawing;
    using System.Runtime.CompilerServices;
    using System.Windows.Forms;

    public class TaskViewChartMeas : TaskViewChartDL
    {
        private string m_strCaption;
        private IContainer components;

        public TaskViewChartMeas(string Caption)
        {
            this.components = null;
            this.InitializeComponent();
            this.m_strCaption = Caption;
        }

        public void DatasetToDisplayChangedHold(CDataset Dataset)
        {
            // Only the hold path clears TempZoomed on the passed header; the live path leaves it
            // unchanged.
            Dataset.DatasetHeader.TempZoomed = false;
            // The mode is set before DatasetToDisplayChanged runs, so that call sees the new mode.
            base.m_eDSMode = teDatasetMode.tDataSetHold;
            this.DatasetToDisplayChanged(Dataset);
        }

        public void DatasetToDisplayChangedLive(CDataset Dataset)
        {
            base.m_eDSMode = teDatasetMode.tDataSetLive;
            this.DatasetToDisplayChanged(Dataset);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.AutoScaleMode = AutoScaleMode.Font;
        }

        public void SetLabelMsgText(string strMsg)
        {
            base.LabelMsgsText = strMsg;
        }

        public void UpdateGraphHST(CDatasetHeaderHST dshHST, List<CSubDataset> SubDatasets)
        {
            base.UpdateHeaderDateTime(dshHST.StoringDateTime);
            // The header date and OffsetTime both take StoringDateTime before the pane is filled.
            base.OffsetTime = dshHST.StoringDateTime;
            CChartHelpers.FillGraphPaneHST(dshHST, SubDatasets, true, base.GraphPaneGraph);
            CChartHelpers.AlignMarkerRight(base.GraphPaneGraph);
        }

        public void UpdateGraphT1(CDatasetHeaderTIM dshTIM, List<CSubDataset> SubDatasets, int StartIndex)
        {
            // Unlike the HST path, this leaves the header time and OffsetTime unchanged.
            CChartHelpers.FillGraphPaneT1(dshTIM, SubDatasets, base.GraphPaneGraph, StartIndex);
            CChartHelpers.AlignMarkerRight(base.GraphPaneGraph);
        }

        public override string Caption
        {
            get
            {
                return this.m_strCaption;
            }
        }
    }
}
