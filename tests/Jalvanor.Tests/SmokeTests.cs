using Xunit;
using Jalvanor.DeviceCommunication.NBM;

namespace Jalvanor.Tests
{
	public class SmokeTests
	{
		[Fact]
		public void DataCommandAsksForIndex()
		{
			CGetDLDataCmd cmd = new CGetDLDataCmd();
			cmd.Index = 3;
			Assert.Equal("DL_DATA? 3", cmd.TxString);
		}
	}
}
