namespace Jalvanor.NBM_TS
{
    partial class TaskViewValuesBase
    {
        private System.Windows.Forms.DataGridView dataGridView1;
        private System.Windows.Forms.DataGridView dataGridView2;
        private System.Windows.Forms.Label labelCaptionDGV1;
        private System.Windows.Forms.Label labelCaptionDGV2;
        private System.Windows.Forms.Label labelCaptionDGV1a;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column201;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column202;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column203;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column204;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column205;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column206;
        private System.Windows.Forms.DataGridViewTextBoxColumn ColumnEmpty2;
        private System.Windows.Forms.Label labelDSZoomed;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column101;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column102;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column103;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column104;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column105;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column106;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column107;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column108;
        private System.Windows.Forms.DataGridViewTextBoxColumn Column109;
        private System.Windows.Forms.DataGridViewTextBoxColumn ColumnEmpty1;
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code
        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle1 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle2 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle3 = new System.Windows.Forms.DataGridViewCellStyle();
            System.Windows.Forms.DataGridViewCellStyle dataGridViewCellStyle4 = new System.Windows.Forms.DataGridViewCellStyle();
            this.dataGridView1 = new System.Windows.Forms.DataGridView();
            this.Column101 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Column102 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Column103 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Column104 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Column105 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Column106 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Column107 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Column108 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Column109 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ColumnEmpty1 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.dataGridView2 = new System.Windows.Forms.DataGridView();
            this.Column201 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Column202 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Column203 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Column204 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Column205 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.Column206 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.ColumnEmpty2 = new System.Windows.Forms.DataGridViewTextBoxColumn();
            this.labelCaptionDGV1 = new System.Windows.Forms.Label();
            this.labelCaptionDGV2 = new System.Windows.Forms.Label();
            this.labelCaptionDGV1a = new System.Windows.Forms.Label();
            this.labelDSZoomed = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView2)).BeginInit();
            this.SuspendLayout();
            // 
            // dataGridView1
            // 
            this.dataGridView1.AllowUserToAddRows = false;
            this.dataGridView1.AllowUserToDeleteRows = false;
            this.dataGridView1.AllowUserToResizeRows = false;
            this.dataGridView1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.dataGridView1.BackgroundColor = System.Drawing.Color.White;
            dataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle1.BackColor = System.Drawing.Color.LightGray;
            dataGridViewCellStyle1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black;
            dataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.LightGray;
            dataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.Black;
            dataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.dataGridView1.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle1;
            this.dataGridView1.ColumnHeadersHeight = 24;
            this.dataGridView1.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.Column101,
            this.Column102,
            this.Column103,
            this.Column104,
            this.Column105,
            this.Column106,
            this.Column107,
            this.Column108,
            this.Column109,
            this.ColumnEmpty1});
            dataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle2.BackColor = System.Drawing.Color.White;
            dataGridViewCellStyle2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle2.ForeColor = System.Drawing.Color.Black;
            dataGridViewCellStyle2.SelectionBackColor = System.Drawing.Color.White;
            dataGridViewCellStyle2.SelectionForeColor = System.Drawing.Color.Black;
            dataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dataGridView1.DefaultCellStyle = dataGridViewCellStyle2;
            this.dataGridView1.EnableHeadersVisualStyles = false;
            this.dataGridView1.GridColor = System.Drawing.Color.DarkGray;
            this.dataGridView1.Location = new System.Drawing.Point(24, 191);
            this.dataGridView1.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
            this.dataGridView1.Name = "dataGridView1";
            this.dataGridView1.ReadOnly = true;
            this.dataGridView1.RowHeadersVisible = false;
            this.dataGridView1.RowTemplate.Height = 34;
            this.dataGridView1.ScrollBars = System.Windows.Forms.ScrollBars.None;
            this.dataGridView1.Size = new System.Drawing.Size(1013, 185);
            this.dataGridView1.TabIndex = 4;
            this.dataGridView1.Visible = false;
            this.dataGridView1.SizeChanged += new System.EventHandler(this.dataGridView_SizeChanged);
            // 
            // Column101
            // 
            this.Column101.HeaderText = "Column101";
            this.Column101.Name = "Column101";
            this.Column101.ReadOnly = true;
            this.Column101.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // Column102
            // 
            this.Column102.HeaderText = "Column102";
            this.Column102.Name = "Column102";
            this.Column102.ReadOnly = true;
            this.Column102.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // Column103
            // 
            this.Column103.HeaderText = "Column103";
            this.Column103.Name = "Column103";
            this.Column103.ReadOnly = true;
            this.Column103.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // Column104
            // 
            this.Column104.HeaderText = "Column104";
            this.Column104.Name = "Column104";
            this.Column104.ReadOnly = true;
            this.Column104.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // Column105
            // 
            this.Column105.HeaderText = "Column105";
            this.Column105.Name = "Column105";
            this.Column105.ReadOnly = true;
            this.Column105.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // Column106
            // 
            this.Column106.HeaderText = "Column106";
            this.Column106.Name = "Column106";
            this.Column106.ReadOnly = true;
            this.Column106.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // Column107
            // 
            this.Column107.HeaderText = "Column107";
            this.Column107.Name = "Column107";
            this.Column107.ReadOnly = true;
            this.Column107.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // Column108
            // 
            this.Column108.HeaderText = "Column108";
            this.Column108.Name = "Column108";
            this.Column108.ReadOnly = true;
            this.Column108.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // Column109
            // 
            this.Column109.HeaderText = "Column109";
            this.Column109.Name = "Column109";
            this.Column109.ReadOnly = true;
            this.Column109.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // ColumnEmpty1
            // 
            this.ColumnEmpty1.HeaderText = "";
            this.ColumnEmpty1.Name = "ColumnEmpty1";
            this.ColumnEmpty1.ReadOnly = true;
            this.ColumnEmpty1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // dataGridView2
            // 
            this.dataGridView2.AllowUserToAddRows = false;
            this.dataGridView2.AllowUserToDeleteRows = false;
            this.dataGridView2.AllowUserToResizeRows = false;
            this.dataGridView2.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.dataGridView2.BackgroundColor = System.Drawing.Color.White;
            dataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle3.BackColor = System.Drawing.Color.LightGray;
            dataGridViewCellStyle3.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle3.ForeColor = System.Drawing.Color.Black;
            dataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.LightGray;
            dataGridViewCellStyle3.SelectionForeColor = System.Drawing.Color.Black;
            dataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.True;
            this.dataGridView2.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle3;
            this.dataGridView2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing;
            this.dataGridView2.Columns.AddRange(new System.Windows.Forms.DataGridViewColumn[] {
            this.Column201,
            this.Column202,
            this.Column203,
            this.Column204,
            this.Column205,
            this.Column206,
            this.ColumnEmpty2});
            dataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft;
            dataGridViewCellStyle4.BackColor = System.Drawing.Color.White;
            dataGridViewCellStyle4.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            dataGridViewCellStyle4.ForeColor = System.Drawing.Color.Black;
            dataGridViewCellStyle4.SelectionBackColor = System.Drawing.Color.White;
            dataGridViewCellStyle4.SelectionForeColor = System.Drawing.Color.Black;
            dataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.False;
            this.dataGridView2.DefaultCellStyle = dataGridViewCellStyle4;
            this.dataGridView2.EnableHeadersVisualStyles = false;
            this.dataGridView2.GridColor = System.Drawing.Color.DarkGray;
            this.dataGridView2.Location = new System.Drawing.Point(24, 441);
            this.dataGridView2.Margin = new System.Windows.Forms.Padding(4, 4, 4, 4);
            this.dataGridView2.Name = "dataGridView2";
            this.dataGridView2.ReadOnly = true;
            this.dataGridView2.RowHeadersVisible = false;
            this.dataGridView2.RowTemplate.Height = 24;
            this.dataGridView2.ScrollBars = System.Windows.Forms.ScrollBars.None;
            this.dataGridView2.Size = new System.Drawing.Size(1013, 146);
            this.dataGridView2.TabIndex = 5;
            this.dataGridView2.Visible = false;
            this.dataGridView2.SizeChanged += new System.EventHandler(this.dataGridView_SizeChanged);
            // 
            // Column201
            // 
            this.Column201.HeaderText = "Column201";
            this.Column201.Name = "Column201";
            this.Column201.ReadOnly = true;
            this.Column201.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // Column202
            // 
            this.Column202.HeaderText = "Column202";
            this.Column202.Name = "Column202";
            this.Column202.ReadOnly = true;
            this.Column202.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // Column203
            // 
            this.Column203.HeaderText = "Column203";
            this.Column203.Name = "Column203";
            this.Column203.ReadOnly = true;
            this.Column203.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // Column204
            // 
            this.Column204.HeaderText = "Column204";
            this.Column204.Name = "Column204";
            this.Column204.ReadOnly = true;
            this.Column204.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // Column205
            // 
            this.Column205.HeaderText = "Column205";
            this.Column205.Name = "Column205";
            this.Column205.ReadOnly = true;
            this.Column205.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // Column206
            // 
            this.Column206.HeaderText = "Column206";
            this.Column206.Name = "Column206";
            this.Column206.ReadOnly = true;
            this.Column206.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // ColumnEmpty2
            // 
            this.ColumnEmpty2.HeaderText = "";
            this.ColumnEmpty2.Name = "ColumnEmpty2";
            this.ColumnEmpty2.ReadOnly = true;
            this.ColumnEmpty2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable;
            // 
            // labelCaptionDGV1
            // 
            this.labelCaptionDGV1.AutoSize = true;
            this.labelCaptionDGV1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelCaptionDGV1.Location = new System.Drawing.Point(20, 191);
            this.labelCaptionDGV1.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.labelCaptionDGV1.Name = "labelCaptionDGV1";
            this.labelCaptionDGV1.Size = new System.Drawing.Size(140, 17);
            this.labelCaptionDGV1.TabIndex = 6;
            this.labelCaptionDGV1.Text = "labelCaptionDGV1";
            this.labelCaptionDGV1.Visible = false;
            // 
            // labelCaptionDGV2
            // 
            this.labelCaptionDGV2.AutoSize = true;
            this.labelCaptionDGV2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelCaptionDGV2.Location = new System.Drawing.Point(20, 421);
            this.labelCaptionDGV2.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.labelCaptionDGV2.Name = "labelCaptionDGV2";
            this.labelCaptionDGV2.Size = new System.Drawing.Size(140, 17);
            this.labelCaptionDGV2.TabIndex = 7;
            this.labelCaptionDGV2.Text = "labelCaptionDGV2";
            this.labelCaptionDGV2.Visible = false;
            // 
            // labelCaptionDGV1a
            // 
            this.labelCaptionDGV1a.AutoSize = true;
            this.labelCaptionDGV1a.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelCaptionDGV1a.Location = new System.Drawing.Point(259, 191);
            this.labelCaptionDGV1a.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.labelCaptionDGV1a.Name = "labelCaptionDGV1a";
            this.labelCaptionDGV1a.Size = new System.Drawing.Size(149, 17);
            this.labelCaptionDGV1a.TabIndex = 8;
            this.labelCaptionDGV1a.Text = "labelCaptionDGV1a";
            this.labelCaptionDGV1a.Visible = false;
            // 
            // labelDSZoomed
            // 
            this.labelDSZoomed.AutoSize = true;
            this.labelDSZoomed.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.labelDSZoomed.ForeColor = System.Drawing.Color.Red;
            this.labelDSZoomed.Location = new System.Drawing.Point(20, 165);
            this.labelDSZoomed.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.labelDSZoomed.Name = "labelDSZoomed";
            this.labelDSZoomed.Size = new System.Drawing.Size(122, 17);
            this.labelDSZoomed.TabIndex = 9;
            this.labelDSZoomed.Text = "labelDSZoomed";
            this.labelDSZoomed.Visible = false;
            // 
            // TaskViewValuesBase
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 16F);
            this.BackColor = System.Drawing.Color.Transparent;
            this.Controls.Add(this.labelDSZoomed);
            this.Controls.Add(this.labelCaptionDGV1a);
            this.Controls.Add(this.labelCaptionDGV2);
            this.Controls.Add(this.labelCaptionDGV1);
            this.Controls.Add(this.dataGridView2);
            this.Controls.Add(this.dataGridView1);
            this.Margin = new System.Windows.Forms.Padding(5, 5, 5, 5);
            this.Name = "TaskViewValuesBase";
            this.SizeChanged += new System.EventHandler(this.TaskViewValuesBase_SizeChanged);
            this.Controls.SetChildIndex(this.dataGridView1, 0);
            this.Controls.SetChildIndex(this.dataGridView2, 0);
            this.Controls.SetChildIndex(this.labelCaptionDGV1, 0);
            this.Controls.SetChildIndex(this.labelCaptionDGV2, 0);
            this.Controls.SetChildIndex(this.labelCaptionDGV1a, 0);
            this.Controls.SetChildIndex(this.labelDSZoomed, 0);
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView1)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.dataGridView2)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion
    }
}
