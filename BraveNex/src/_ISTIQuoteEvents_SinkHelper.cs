/*
 * Implements the quote events interface as an event sink: each callback forwards its argument to
 * the public delegate field of the same name, and does nothing when that field is null. The fields
 * are public and this class never sets any of them to a handler, so whatever holds the helper
 * wires them up. Every argument is passed by reference straight through, so a handler that changes
 * the struct, string or array changes it for the caller of the sink method too. The cookie is only
 * set to zero here and never read.
 */
using System.Runtime.InteropServices;
using System;

#pragma warning disable 1591

namespace BraveNex
{
    /// <summary>
    /// With ClassInterfaceType.None, COM clients see no generated class interface, only the
    /// implemented _ISTIQuoteEvents. FHidden marks the type hidden in the type library.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class _ISTIQuoteEvents_SinkHelper : _ISTIQuoteEvents
    {
        /// <summary>
        /// One delegate per callback. A null field means that callback is silently dropped, which
        /// is the state the constructor leaves all of them in.
        /// </summary>
        public _ISTIQuoteEvents_OnSTIQuoteUpdateEventHandler m_OnSTIQuoteUpdateDelegate;
        public _ISTIQuoteEvents_OnSTIQuoteSnapEventHandler m_OnSTIQuoteSnapDelegate;
        public _ISTIQuoteEvents_OnSTIShutdownEventHandler m_OnSTIShutdownDelegate;
        public _ISTIQuoteEvents_OnSTIQuoteRqstEventHandler m_OnSTIQuoteRqstDelegate;
        public _ISTIQuoteEvents_OnSTIGreeksUpdateEventHandler m_OnSTIGreeksUpdateDelegate;
        public _ISTIQuoteEvents_OnSTINewsUpdateEventHandler m_OnSTINewsUpdateDelegate;
        public _ISTIQuoteEvents_OnSTIQuoteUpdateXMLEventHandler m_OnSTIQuoteUpdateXMLDelegate;
        public _ISTIQuoteEvents_OnSTIQuoteSnapXMLEventHandler m_OnSTIQuoteSnapXMLDelegate;
        public _ISTIQuoteEvents_OnSTIQuoteRqstXMLEventHandler m_OnSTIQuoteRqstXMLDelegate;
        public _ISTIQuoteEvents_OnSTIGreeksUpdateXMLEventHandler m_OnSTIGreeksUpdateXMLDelegate;
        public _ISTIQuoteEvents_OnSTINewsUpdateXMLEventHandler m_OnSTINewsUpdateXMLDelegate;
        public _ISTIQuoteEvents_OnSTIL2UpdateEventHandler m_OnSTIL2UpdateDelegate;
        public _ISTIQuoteEvents_OnSTIL2UpdateXMLEventHandler m_OnSTIL2UpdateXMLDelegate;
        public _ISTIQuoteEvents_OnSTIL2ReplyEventHandler m_OnSTIL2ReplyDelegate;
        public _ISTIQuoteEvents_OnSTIL2ReplyXMLEventHandler m_OnSTIL2ReplyXMLDelegate;
        public _ISTIQuoteEvents_OnSTIScannerUpdateEventHandler m_OnSTIScannerUpdateDelegate;
        public _ISTIQuoteEvents_OnSTIScannerUpdateXMLEventHandler m_OnSTIScannerUpdateXMLDelegate;
        /// <summary>
        /// An integer slot kept for the holder's use; nothing in this class uses it beyond zeroing
        /// it.
        /// </summary>
        public int m_dwCookie;
        public void OnSTIQuoteUpdate(ref structSTIQuoteUpdate update)
        {
            // The null check is what lets a callback arrive with no handler attached; calling a
            // null delegate would throw NullReferenceException back into the caller of the sink.
            if (m_OnSTIQuoteUpdateDelegate != null)
            {
                // The same ref is handed on, so edits the handler makes to the update struct reach
                // the caller rather than a copy.
                m_OnSTIQuoteUpdateDelegate(ref update);
            }
        }

        public void OnSTIQuoteSnap(ref structSTIQuoteSnap snap)
        {
            if (m_OnSTIQuoteSnapDelegate != null)
            {
                m_OnSTIQuoteSnapDelegate(ref snap);
            }
        }

        /// <summary>
        /// The one callback with no payload, so there is nothing to pass by reference.
        /// </summary>
        public void OnSTIShutdown()
        {
            if (m_OnSTIShutdownDelegate != null)
            {
                m_OnSTIShutdownDelegate();
            }
        }

        public void OnSTIQuoteRqst(ref structSTIQuoteRqst request)
        {
            if (m_OnSTIQuoteRqstDelegate != null)
            {
                m_OnSTIQuoteRqstDelegate(ref request);
            }
        }

        public void OnSTIGreeksUpdate(ref structSTIGreeksUpdate update)
        {
            if (m_OnSTIGreeksUpdateDelegate != null)
            {
                m_OnSTIGreeksUpdateDelegate(ref update);
            }
        }

        public void OnSTINewsUpdate(ref structSTINewsUpdate update)
        {
            if (m_OnSTINewsUpdateDelegate != null)
            {
                m_OnSTINewsUpdateDelegate(ref update);
            }
        }

        /// <summary>
        /// The XML callbacks carry a string instead of a struct. Since it is passed by ref, a
        /// handler may assign a new string, and that string is what the caller sees afterwards.
        /// </summary>
        public void OnSTIQuoteUpdateXML(ref string xml)
        {
            if (m_OnSTIQuoteUpdateXMLDelegate != null)
            {
                m_OnSTIQuoteUpdateXMLDelegate(ref xml);
            }
        }

        public void OnSTIQuoteSnapXML(ref string xml)
        {
            if (m_OnSTIQuoteSnapXMLDelegate != null)
            {
                m_OnSTIQuoteSnapXMLDelegate(ref xml);
            }
        }

        public void OnSTIQuoteRqstXML(ref string xml)
        {
            if (m_OnSTIQuoteRqstXMLDelegate != null)
            {
                m_OnSTIQuoteRqstXMLDelegate(ref xml);
            }
        }

        public void OnSTIGreeksUpdateXML(ref string xml)
        {
            if (m_OnSTIGreeksUpdateXMLDelegate != null)
            {
                m_OnSTIGreeksUpdateXMLDelegate(ref xml);
            }
        }

        public void OnSTINewsUpdateXML(ref string xml)
        {
            if (m_OnSTINewsUpdateXMLDelegate != null)
            {
                m_OnSTINewsUpdateXMLDelegate(ref xml);
            }
        }

        public void OnSTIL2Update(ref structSTIL2Update update)
        {
            if (m_OnSTIL2UpdateDelegate != null)
            {
                m_OnSTIL2UpdateDelegate(ref update);
            }
        }

        public void OnSTIL2UpdateXML(ref string xml)
        {
            if (m_OnSTIL2UpdateXMLDelegate != null)
            {
                m_OnSTIL2UpdateXMLDelegate(ref xml);
            }
        }

        /// <summary>
        /// The level 2 reply arrives as an untyped System.Array. Its element type is not checked
        /// here; the handler must cast or inspect the elements itself.
        /// </summary>
        public void OnSTIL2Reply(ref System.Array updates)
        {
            if (m_OnSTIL2ReplyDelegate != null)
            {
                m_OnSTIL2ReplyDelegate(ref updates);
            }
        }

        public void OnSTIL2ReplyXML(ref string xml)
        {
            if (m_OnSTIL2ReplyXMLDelegate != null)
            {
                m_OnSTIL2ReplyXMLDelegate(ref xml);
            }
        }

        /// <summary>
        /// Follows the same rule as the other callbacks: forward by ref if a handler is set,
        /// otherwise return at once.
        /// </summary>
        public void OnSTIScannerUpdate(ref structSTIScannerUpdate update)
        {
            if (m_OnSTIScannerUpdateDelegate != null)
            {
                m_OnSTIScannerUpdateDelegate(ref update);
            }
        }

        public void OnSTIScannerUpdateXML(ref string xml)
        {
            if (m_OnSTIScannerUpdateXMLDelegate != null)
            {
                m_OnSTIScannerUpdateXMLDelegate(ref xml);
            }
        }

        /// <summary>
        /// Internal, so only code in the same assembly can create a sink. The explicit zero and
        /// null assignments match the field defaults, so a new helper forwards nothing until its
        /// fields are set.
        /// </summary>
        internal _ISTIQuoteEvents_SinkHelper()
        {
            m_dwCookie = 0;
            m_OnSTIQuoteUpdateDelegate = null;
            m_OnSTIQuoteSnapDelegate = null;
            m_OnSTIShutdownDelegate = null;
            m_OnSTIQuoteRqstDelegate = null;
            m_OnSTIGreeksUpdateDelegate = null;
            m_OnSTINewsUpdateDelegate = null;
            m_OnSTIQuoteUpdateXMLDelegate = null;
            m_OnSTIQuoteSnapXMLDelegate = null;
            m_OnSTIQuoteRqstXMLDelegate = null;
            m_OnSTIGreeksUpdateXMLDelegate = null;
            m_OnSTINewsUpdateXMLDelegate = null;
            m_OnSTIL2UpdateDelegate = null;
            m_OnSTIL2UpdateXMLDelegate = null;
            m_OnSTIL2ReplyDelegate = null;
            m_OnSTIL2ReplyXMLDelegate = null;
            m_OnSTIScannerUpdateDelegate = null;
            m_OnSTIScannerUpdateXMLDelegate = null;
        }
    }
}

#pragma warning restore 1591
