/*
 * Implements _ISTIPositionEvents by relaying position updates, XML updates and shutdown callbacks
 * to the matching public delegate fields. The null checks make an unset field drop its callback
 * instead of throwing.
 */
using System.Runtime.InteropServices;

namespace BraveNex
{
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class _ISTIPositionEvents_SinkHelper : _ISTIPositionEvents
    {
        public _ISTIPositionEvents_OnSTIPositionUpdateEventHandler m_OnSTIPositionUpdateDelegate = null;
        public _ISTIPositionEvents_OnSTIShutdownEventHandler m_OnSTIShutdownDelegate = null;
        public _ISTIPositionEvents_OnSTIPositionUpdateXMLEventHandler m_OnSTIPositionUpdateXMLDelegate = null;
        public int m_dwCookie = 0;

        internal _ISTIPositionEvents_SinkHelper()
        {
        }

        public void OnSTIPositionUpdate(ref structSTIPositionUpdate update)
        {
            if (m_OnSTIPositionUpdateDelegate != null)
                m_OnSTIPositionUpdateDelegate(ref update);
        }

        public void OnSTIShutdown()
        {
            if (m_OnSTIShutdownDelegate != null)
                m_OnSTIShutdownDelegate();
        }

        /// <summary>
        /// xml goes through by reference, so a handler that reassigns it changes the string seen by
        /// the caller.
        /// </summary>
        public void OnSTIPositionUpdateXML(ref string xml)
        {
            if (m_OnSTIPositionUpdateXMLDelegate != null)
                m_OnSTIPositionUpdateXMLDelegate(ref xml);
        }
    }
}
