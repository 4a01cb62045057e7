/*
 * Parameterless callback signature for parse errors, carrying neither sender nor details.
 */
namespace Jalvanor.DeviceCommunication {
	public delegate void ParseErrorDelegate();
}
