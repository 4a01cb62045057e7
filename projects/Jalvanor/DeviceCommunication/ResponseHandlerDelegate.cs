/*
 * Callback signature that receives one CResponse to handle.
 */
namespace Jalvanor.DeviceCommunication {
	public delegate void ResponseHandlerDelegate(CResponse Resp);
}
