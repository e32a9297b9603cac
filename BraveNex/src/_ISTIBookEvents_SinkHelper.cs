/*
 * Implements _ISTIBookEvents by forwarding each callback to its delegate field when one is set, so
 * a callback with no handler is ignored. ClassInterfaceType.None exposes only the implemented
 * event interface to COM. The internal constructor limits creation to this assembly.
 */
using System.Runtime.InteropServices;

namespace BraveNex
{
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class _ISTIBookEvents_SinkHelper : _ISTIBookEvents
    {
        public _ISTIBookEvents_OnSTIBookUpdateEventHandler m_OnSTIBookUpdateDelegate = null;
        public _ISTIBookEvents_OnSTIShutdownEventHandler m_OnSTIShutdownDelegate = null;
        public _ISTIBookEvents_OnSTIBookUpdateXMLEventHandler m_OnSTIBookUpdateXMLDelegate = null;
        public int m_dwCookie = 0;

        internal _ISTIBookEvents_SinkHelper()
        {
        }

        /// <summary>
        /// update is passed by reference, so changes a handler makes reach this method's caller.
        /// </summary>
        public void OnSTIBookUpdate(ref structSTIBookUpdate update)
        {
            if (m_OnSTIBookUpdateDelegate != null)
                m_OnSTIBookUpdateDelegate(ref update);
        }

        public void OnSTIShutdown()
        {
            if (m_OnSTIShutdownDelegate != null)
                m_OnSTIShutdownDelegate();
        }

        public void OnSTIBookUpdateXML(ref string xml)
        {
            if (m_OnSTIBookUpdateXMLDelegate != null)
                m_OnSTIBookUpdateXMLDelegate(ref xml);
        }
    }
}
