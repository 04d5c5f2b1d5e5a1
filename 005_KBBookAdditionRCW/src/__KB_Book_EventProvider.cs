/*
 * Bridges a COM connection point's evtGetFolderName event to .NET delegates. The constructor
 * stores the connection point container. The first added handler triggers Init, which finds the
 * connection point. Each added handler gets its own sink helper, which is advised on that point
 * and kept in a list along with its cookie. Removing a handler unadvises the first helper whose
 * delegate matches it, and removing the last handler releases the point so that the next add
 * starts over. Add and remove both lock on the instance.
 */
namespace KB_BookAdditionRCW
{
    using System;
    using System.Reflection;
    using System.Runtime.InteropServices;

    internal sealed partial class __KB_Book_EventProvider : __KB_Book_Event, IDisposable
    {

        /// <summary>
        /// Set from the object passed to the constructor and read only by Init to look up the
        /// connection point.
        /// </summary>
        private UCOMIConnectionPointContainer m_ConnectionPointContainer;

        /// <summary>
        /// Holds one sink helper per added handler; it is null until Init runs and again after the
        /// last handler is removed.
        /// </summary>
        private System.Collections.ArrayList m_aEventSinkHelpers;

        /// <summary>
        /// Null means uninitialized, so add checks it to run Init lazily.
        /// </summary>
        private UCOMIConnectionPoint m_ConnectionPoint;

        private void Init()
        {

            UCOMIConnectionPoint pConnectionPoint = null;
            Guid tmpGuid = new Guid(new Byte[] {
             0x3d,
             0xe,
             0xd9,
             0x66,
             0x52,
             0x87,
             0xb6,
             0x48,
             0x85,
             0x20,
             0x62,
             0xe,
             0xe1,
             0x2a,
             0x5b,
             0xdf});
            // Asks the container for the connection point that matches the event interface
            // identifier held in tmpGuid.
            m_ConnectionPointContainer.FindConnectionPoint(ref tmpGuid, out pConnectionPoint);
            m_ConnectionPoint = pConnectionPoint;
            m_aEventSinkHelpers = new System.Collections.ArrayList();

        }

        public void add_evtGetFolderName(__KB_Book_evtGetFolderNameEventHandler handler)
        {

            System.Threading.Monitor.Enter(this);
            try
            {
                if ((m_ConnectionPoint == null))
                {
                    this.Init();
                }

                __KB_Book_SinkHelper helper = new __KB_Book_SinkHelper();
                int cookie;
                // Advise returns a cookie for this sink, and it is kept on the helper because
                // Unadvise needs it later.
                m_ConnectionPoint.Advise(helper, out cookie);
                helper.m_dwCookie = cookie;
                helper.m_evtGetFolderNameDelegate = handler;
                m_aEventSinkHelpers.Add(helper);

            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }

        }

        public void remove_evtGetFolderName(__KB_Book_evtGetFolderNameEventHandler handler)
        {
            System.Threading.Monitor.Enter(this);
            try
            {
                int index = 0;
                // A null list, as before any add, counts as zero helpers.
                int count = m_aEventSinkHelpers == null ? 0 : m_aEventSinkHelpers.Count;
                if ((0 < count))
                {
                    do
                    {
                        __KB_Book_SinkHelper helper = ((__KB_Book_SinkHelper)(m_aEventSinkHelpers[index]));
                        // Only the first helper whose delegate equals the handler is removed, so a
                        // handler added twice must be removed twice.
                        if (((helper.m_evtGetFolderNameDelegate != null) 
                          && helper.m_evtGetFolderNameDelegate.Equals(handler)))
                        {
                            m_aEventSinkHelpers.RemoveAt(index);
                            m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // count was read before RemoveAt, so 1 means the list is now empty;
                            // nulling the point makes the next add call Init again.
                            if ((count == 1))
                            {
                                Marshal.ReleaseComObject(m_ConnectionPoint);
                                m_ConnectionPoint = null;
                                m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                        index = (index + 1);
                    }
                    while ((index < count));
                }
            }
            finally
            {
                System.Threading.Monitor.Exit(this);
            }
        }

        public __KB_Book_EventProvider(object pContainer)
        {
            m_ConnectionPointContainer = ((UCOMIConnectionPointContainer)(pContainer));
        }

        public void Dispose()
        {
            // Runs Finalize through reflection, then SuppressFinalize keeps the runtime from
            // finalizing the object again.
            typeof(object).GetMethod("Finalize", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(this, null);
            GC.SuppressFinalize(this);
        }
    }
}
