namespace KB_BookAdditionRCW
{
    // Event interface of the book addition coclass, with the sink helper and delegate that
    // __KB_Book_EventProvider connects through the COM connection point.
    public delegate void __KB_Book_evtGetFolderNameEventHandler(ref string strFolderName);

    public interface __KB_Book_Event
    {
    }

    public sealed class __KB_Book_SinkHelper
    {
        public int m_dwCookie;
        public __KB_Book_evtGetFolderNameEventHandler m_evtGetFolderNameDelegate;
    }
}
