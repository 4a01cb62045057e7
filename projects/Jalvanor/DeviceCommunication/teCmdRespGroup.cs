/*
 * Four command response groups, valued 0 through 3 in declaration order.
 */
namespace Jalvanor.DeviceCommunication {
	public enum teCmdRespGroup {
		WITHOUT_RESP,
		NORMAL_RESP,
		CYCLIC_RESP,
		LONG_RESP
	}
}
