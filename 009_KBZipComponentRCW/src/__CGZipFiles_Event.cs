using System;

namespace KB_ZipComponentRCW
{
	// Event interface of the zip component's coclass, with the sink helper and delegate that
	// __CGZipFiles_EventProvider connects through the COM connection point.
	public delegate void __CGZipFiles_evtBuildStatusEventHandler(ref string strStatus);

	public interface __CGZipFiles_Event
	{
	}

	public sealed class __CGZipFiles_SinkHelper
	{
		public int m_dwCookie;
		public __CGZipFiles_evtBuildStatusEventHandler m_evtBuildStatusDelegate;
	}
}
