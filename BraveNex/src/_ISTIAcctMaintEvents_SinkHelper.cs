/*
 * Receives account-maintenance events through the _ISTIAcctMaintEvents interface and forwards each
 * one to its matching public delegate field, doing nothing when that delegate is null. The
 * internal constructor starts all three delegates as null and m_dwCookie at zero, so a new sink
 * forwards nothing until a delegate is assigned.
 */
using System.Runtime.InteropServices;
using System;

#pragma warning disable 1591

namespace BraveNex
{
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class _ISTIAcctMaintEvents_SinkHelper : _ISTIAcctMaintEvents
    {
        public _ISTIAcctMaintEvents_OnSTIAcctUpdateEventHandler m_OnSTIAcctUpdateDelegate;
        public _ISTIAcctMaintEvents_OnSTIShutdownEventHandler m_OnSTIShutdownDelegate;
        public _ISTIAcctMaintEvents_OnSTIAcctUpdateXMLEventHandler m_OnSTIAcctUpdateXMLDelegate;
        public int m_dwCookie;
        public void OnSTIAcctUpdate(ref structSTIAcctUpdate update)
        {
            if (m_OnSTIAcctUpdateDelegate != null)
            {
                // The struct is passed on by ref, so any change a handler makes to it reaches the
                // caller of OnSTIAcctUpdate.
                m_OnSTIAcctUpdateDelegate(ref update);
            }
        }

        public void OnSTIShutdown()
        {
            if (m_OnSTIShutdownDelegate != null)
            {
                m_OnSTIShutdownDelegate();
            }
        }

        public void OnSTIAcctUpdateXML(ref string xml)
        {
            if (m_OnSTIAcctUpdateXMLDelegate != null)
            {
                // Also passed by ref, so a handler may replace the string the caller sees.
                m_OnSTIAcctUpdateXMLDelegate(ref xml);
            }
        }

        internal _ISTIAcctMaintEvents_SinkHelper()
        {
            m_dwCookie = 0;
            m_OnSTIAcctUpdateDelegate = null;
            m_OnSTIShutdownDelegate = null;
            m_OnSTIAcctUpdateXMLDelegate = null;
        }
    }
}

#pragma warning restore 1591
