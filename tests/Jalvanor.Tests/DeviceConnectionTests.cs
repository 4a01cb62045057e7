using System;
using System.Diagnostics;
using System.IO;
using System.Threading;
using Xunit;
using Jalvanor.DeviceCommunication;
using Jalvanor.DeviceCommunication.NBM;

namespace Jalvanor.Tests
{
	/// <summary>
	/// Starts the meter's stand-in (stubs/nbm-device) with its default 550 state on a pty linked into
	/// a temp folder. Mono's SerialPort opens a pty only when the test process runs with LD_PRELOAD set
	/// to the stand-in's shim (printed by stubs/nbm-device/start-device.sh --shim); the README's test
	/// command sets it.
	/// </summary>
	public class DeviceStandIn : IDisposable
	{
		public readonly string Folder = Path.Combine(Path.GetTempPath(), "nbm-test-" + Guid.NewGuid().ToString("N"));
		private Process m_Process;

		public DeviceStandIn()
		{
			string strRoot = AppDomain.CurrentDomain.BaseDirectory;
			// Walks up from the test binaries' folder until it reaches the folder that holds the
			// start script. TrimEnd('/') makes GetDirectoryName move to the parent rather than
			// only stripping a trailing slash.
			while (!File.Exists(Path.Combine(strRoot, "stubs/nbm-device/start-device.sh")))
				strRoot = Path.GetDirectoryName(strRoot.TrimEnd('/'));
			Directory.CreateDirectory(Folder);
			// The paths are quoted so that spaces in the temp path stay within one bash argument
			// each.
			ProcessStartInfo psi = new ProcessStartInfo("bash", string.Format("\"{0}/stubs/nbm-device/start-device.sh\" --type 550 --link \"{1}\" --state \"{2}\"",
				strRoot, PortName, Path.Combine(Folder, "state.json")));
			psi.UseShellExecute = false;
			m_Process = Process.Start(psi);
			// Waits at most 200 × 50 ms = 10 s for the link file. If it never appears, the
			// constructor returns anyway and the tests fail on connecting.
			for (int i = 0; i < 200 && !File.Exists(PortName); i++)
				Thread.Sleep(50);
		}

		public string PortName
		{
			get { return Path.Combine(Folder, "ttyNBM"); }
		}

		public void Dispose()
		{
			m_Process.Kill();
			// Waiting for the exit means the process is gone before its folder and state file are
			// deleted.
			m_Process.WaitForExit();
			Directory.Delete(Folder, true);
		}
	}

	public class DeviceConnectionTests : IClassFixture<DeviceStandIn>
	{
		private DeviceStandIn m_Device;
		private CCommunicationManager m_Comm = new CCommunicationManager();
		private string m_strEvent;

		public DeviceConnectionTests(DeviceStandIn Device)
		{
			m_Device = Device;
			m_Comm.Connected += (sender, e) => m_strEvent = "Connected";
			m_Comm.NoDeviceFound += (sender, e) => m_strEvent = "NoDeviceFound";
		}

		private bool Poll(Func<bool> Done)
		{
			// At most 1000 rounds with a 10 ms sleep each, about 10 s. Done is checked once more
			// at the end, so the caller sees the final state even after a timeout.
			for (int i = 0; i < 1000 && !Done(); i++)
			{
				// Handlers and events are waited for only by pumping PollQueues on this thread.
				m_Comm.PollQueues();
				Thread.Sleep(10);
			}
			return Done();
		}

		private CResponse Send(CCommand Cmd)
		{
			CResponse Resp = null;
			Cmd.ResponseHandler = r => Resp = r;
			// The enqueue itself must succeed before any response is waited for.
			Assert.True(m_Comm.EnqueueCmd(0, Cmd));
			Assert.True(Poll(() => Resp != null));
			return Resp;
		}

		[Fact]
		public void ConnectReadsDeviceAndProbeInfo()
		{
			m_Comm.Connect(m_Device.PortName);
			Assert.True(Poll(() => m_strEvent != null));
			Assert.Equal("Connected", m_strEvent);

			CDeviceInfoResp Device = (CDeviceInfoResp)Send(new CGetDeviceInfoCmd());
			Assert.Equal("B-00142", Device.SerialNumber);
			Assert.Equal(new Version(2, 3, 0, 0), Device.FirmwareVersionDevice);
			Assert.Equal(new DateTime(2027, 11, 10), Device.CalibrationDueDate);
			CProbeInfoResp Probe = (CProbeInfoResp)Send(new CGetProbeInfoCmd());
			Assert.Equal("P-0815", Probe.SerialNumber);
			Assert.Equal(new DateTime(2027, 10, 1), Probe.CalibrationDueDate);
			CProbeDataResp ProbeData = (CProbeDataResp)Send(new CGetProbeDataCmd());
			Assert.Equal(new float[] { 1.05f, 1.02f, 1.0f, 0.98f, 1.01f, 1.06f }, ProbeData.ProbePartA.CorrectionFactors);

			m_Comm.Disconnect();
			// Disconnecting finishes only while the queues are pumped, so the test polls until
			// IsConnected turns false.
			Assert.True(Poll(() => !m_Comm.IsConnected));
		}

		[Fact]
		public void ConnectWithoutDeviceEndsInNoDeviceFound()
		{
			m_Comm.Connect(Path.Combine(m_Device.Folder, "ttyNone"));
			Assert.True(Poll(() => m_strEvent != null));
			Assert.Equal("NoDeviceFound", m_strEvent);
		}
	}
}
