using System;

namespace Jalvanor.NBM_TS
{
	/// <summary>
	/// Base of the configuration task views (device and probe info, setups, standards). The
	/// container's Read/Overwrite/Save File/Open File buttons call the active view's
	/// ReadFromDevice, SendToDevice, Save and Open, and follow its ...ControlEnabled states.
	/// </summary>
	public class TaskViewConfigBase : TaskViewBase
	{
		#region Members

		private bool m_fReadFromDeviceControlEnabled;
		private bool m_fSendToDeviceControlEnabled;
		private bool m_fSaveControlEnabled;
		private bool m_fOpenControlEnabled;

		/// <summary>raised when one of the ...ControlEnabled states changes</summary>
		public event EventHandler ControlEnabledChanged;

		#endregion

		#region Methods to override

		public virtual void ReadFromDevice()
		{
		}

		public virtual void SendToDevice()
		{
		}

		public virtual void Save()
		{
		}

		public virtual void Open()
		{
		}

		#endregion

		#region Control states

		public bool ReadFromDeviceControlEnabled
		{
			get { return m_fReadFromDeviceControlEnabled; }
			set { m_fReadFromDeviceControlEnabled = value; OnControlEnabledChanged(); }
		}

		public bool SendToDeviceControlEnabled
		{
			get { return m_fSendToDeviceControlEnabled; }
			set { m_fSendToDeviceControlEnabled = value; OnControlEnabledChanged(); }
		}

		public bool SaveControlEnabled
		{
			get { return m_fSaveControlEnabled; }
			set { m_fSaveControlEnabled = value; OnControlEnabledChanged(); }
		}

		public bool OpenControlEnabled
		{
			get { return m_fOpenControlEnabled; }
			set { m_fOpenControlEnabled = value; OnControlEnabledChanged(); }
		}

		private void OnControlEnabledChanged()
		{
			if (ControlEnabledChanged != null)
				ControlEnabledChanged(this, EventArgs.Empty);
		}

		#endregion
	}
}
