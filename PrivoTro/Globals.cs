/*
 * Checks a network configuration and returns an exception object, without throwing it, when idle
 * is allowed, or null when it passes.
 */
using CALRAVEL.Nodes.Devices;
using CALRAVEL.Exceptions;
using CALRAVEL.Nodes.Drivers;

namespace PrivoTro
{
	public static class Globals
	{
		public static CALRAVELException ValidateNetConfig(NetConfig netConfig)
		{
			// idle not allowed
			if (netConfig.Idle.Allowed)
			{
				return new CALRAVELException(CALRAVEL_ERR.ERR_INVALID_FIELD_VAL, new string[]{ "Idle not allowed"});
			}
			return null;
		}

	}
}
