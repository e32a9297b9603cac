/*
 * Routes event notifications, arriving through the calls of the _ISTIEventsEvents interface, to
 * handler delegates held in public fields of one sealed helper class. Each interface method checks
 * its own delegate field and, when it is set, calls it with the same arguments, passing ref
 * arguments on by reference. Outside code assigns the fields after constructing the helper, and a
 * notification whose field is null is dropped. The helper keeps no other state besides an integer
 * cookie field.
 */
namespace BraveNex
{
    /// <summary>
    /// ClassInterfaceType.None stops COM interop from generating a class interface, so COM clients
    /// see the class only through the interfaces it implements, and FHidden marks the type as
    /// hidden in the type library.
    /// </summary>
    [System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.None), System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    public sealed class _ISTIEventsEvents_SinkHelper : _ISTIEventsEvents
    {
        /// <summary>
        /// Each callback method reads exactly one of these public fields, so replacing or combining
        /// delegates here changes which handlers a later notification reaches; a null field means
        /// that notification is ignored.
        /// </summary>
        public _ISTIEventsEvents_OnSTITradeUpdateMsgEventHandler m_OnSTITradeUpdateMsgDelegate;

        public _ISTIEventsEvents_OnSTIOrderUpdateMsgEventHandler m_OnSTIOrderUpdateMsgDelegate;

        public _ISTIEventsEvents_OnSTIOrderRejectMsgEventHandler m_OnSTIOrderRejectMsgDelegate;

        public _ISTIEventsEvents_OnSTIOrderConfirmMsgEventHandler m_OnSTIOrderConfirmMsgDelegate;

        public _ISTIEventsEvents_OnSTITradeUpdateEventHandler m_OnSTITradeUpdateDelegate;

        public _ISTIEventsEvents_OnSTIOrderUpdateEventHandler m_OnSTIOrderUpdateDelegate;

        public _ISTIEventsEvents_OnSTIOrderRejectEventHandler m_OnSTIOrderRejectDelegate;

        public _ISTIEventsEvents_OnSTIOrderConfirmEventHandler m_OnSTIOrderConfirmDelegate;

        public _ISTIEventsEvents_OnSTIShutdownEventHandler m_OnSTIShutdownDelegate;

        public _ISTIEventsEvents_OnSTILinkSymChangeEventHandler m_OnSTILinkSymChangeDelegate;

        public _ISTIEventsEvents_OnSTIDropEventHandler m_OnSTIDropDelegate;

        public _ISTIEventsEvents_OnSTITradeUpdateXMLEventHandler m_OnSTITradeUpdateXMLDelegate;

        public _ISTIEventsEvents_OnSTIOrderUpdateXMLEventHandler m_OnSTIOrderUpdateXMLDelegate;

        public _ISTIEventsEvents_OnSTIOrderRejectXMLEventHandler m_OnSTIOrderRejectXMLDelegate;

        public _ISTIEventsEvents_OnSTIOrderConfirmXMLEventHandler m_OnSTIOrderConfirmXMLDelegate;

        public _ISTIEventsEvents_OnSTIServiceDisconnectedEventHandler m_OnSTIServiceDisconnectedDelegate;

        /// <summary>
        /// Set to 0 by the constructor and neither read nor changed anywhere in this class, so its
        /// meaning comes from the code that holds the helper.
        /// </summary>
        public int m_dwCookie;

        /// <summary>
        /// The message object is passed on unchanged, and any exception thrown by the handler is
        /// not caught here, so it reaches the caller of this method.
        /// </summary>
        public void OnSTITradeUpdateMsg(STITradeUpdateMsg message)
        {
            if (this.m_OnSTITradeUpdateMsgDelegate != null)
            {
                this.m_OnSTITradeUpdateMsgDelegate(message);
            }
        }

        public void OnSTIOrderUpdateMsg(STIOrderUpdateMsg message)
        {
            if (this.m_OnSTIOrderUpdateMsgDelegate != null)
            {
                this.m_OnSTIOrderUpdateMsgDelegate(message);
            }
        }

        public void OnSTIOrderRejectMsg(STIOrderRejectMsg message)
        {
            if (this.m_OnSTIOrderRejectMsgDelegate != null)
            {
                this.m_OnSTIOrderRejectMsgDelegate(message);
            }
        }

        public void OnSTIOrderConfirmMsg(STIOrderConfirmMsg message)
        {
            if (this.m_OnSTIOrderConfirmMsgDelegate != null)
            {
                this.m_OnSTIOrderConfirmMsgDelegate(message);
            }
        }

        /// <summary>
        /// The struct is forwarded by reference, so any field the handler changes is visible to the
        /// caller once this returns; with no handler set, the update comes back exactly as
        /// received.
        /// </summary>
        public void OnSTITradeUpdate(ref structSTITradeUpdate update)
        {
            if (this.m_OnSTITradeUpdateDelegate != null)
            {
                this.m_OnSTITradeUpdateDelegate(ref update);
            }
        }

        public void OnSTIOrderUpdate(ref structSTIOrderUpdate update)
        {
            if (this.m_OnSTIOrderUpdateDelegate != null)
            {
                this.m_OnSTIOrderUpdateDelegate(ref update);
            }
        }

        public void OnSTIOrderReject(ref structSTIOrderReject reject)
        {
            if (this.m_OnSTIOrderRejectDelegate != null)
            {
                this.m_OnSTIOrderRejectDelegate(ref reject);
            }
        }

        public void OnSTIOrderConfirm(ref structSTIOrderConfirm confirm)
        {
            if (this.m_OnSTIOrderConfirmDelegate != null)
            {
                this.m_OnSTIOrderConfirmDelegate(ref confirm);
            }
        }

        /// <summary>
        /// Carries no data, so the call only signals the event, and nothing happens when no handler
        /// is assigned.
        /// </summary>
        public void OnSTIShutdown()
        {
            if (this.m_OnSTIShutdownDelegate != null)
            {
                this.m_OnSTIShutdownDelegate();
            }
        }

        public void OnSTILinkSymChange(ref structSTILink link)
        {
            if (this.m_OnSTILinkSymChangeDelegate != null)
            {
                this.m_OnSTILinkSymChangeDelegate(ref link);
            }
        }

        public void OnSTIDrop(ref structSTIDrop drop)
        {
            if (this.m_OnSTIDropDelegate != null)
            {
                this.m_OnSTIDropDelegate(ref drop);
            }
        }

        /// <summary>
        /// Because the string is passed by ref, a handler can assign a different string and the
        /// caller sees that new reference after the call.
        /// </summary>
        public void OnSTITradeUpdateXML(ref string xml)
        {
            if (this.m_OnSTITradeUpdateXMLDelegate != null)
            {
                this.m_OnSTITradeUpdateXMLDelegate(ref xml);
            }
        }

        public void OnSTIOrderUpdateXML(ref string xml)
        {
            if (this.m_OnSTIOrderUpdateXMLDelegate != null)
            {
                this.m_OnSTIOrderUpdateXMLDelegate(ref xml);
            }
        }

        public void OnSTIOrderRejectXML(ref string xml)
        {
            if (this.m_OnSTIOrderRejectXMLDelegate != null)
            {
                this.m_OnSTIOrderRejectXMLDelegate(ref xml);
            }
        }

        public void OnSTIOrderConfirmXML(ref string xml)
        {
            if (this.m_OnSTIOrderConfirmXMLDelegate != null)
            {
                this.m_OnSTIOrderConfirmXMLDelegate(ref xml);
            }
        }

        /// <summary>
        /// Like OnSTIShutdown, this only signals the event and does nothing when its delegate field
        /// is null.
        /// </summary>
        public void OnSTIServiceDisconnected()
        {
            if (this.m_OnSTIServiceDisconnectedDelegate != null)
            {
                this.m_OnSTIServiceDisconnectedDelegate();
            }
        }

        /// <summary>
        /// Being internal, the constructor can only be called from within this assembly; the
        /// explicit zero and nulls match the field defaults, so a new helper forwards nothing until
        /// its delegate fields are assigned.
        /// </summary>
        internal _ISTIEventsEvents_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_OnSTITradeUpdateMsgDelegate = null;
            this.m_OnSTIOrderUpdateMsgDelegate = null;
            this.m_OnSTIOrderRejectMsgDelegate = null;
            this.m_OnSTIOrderConfirmMsgDelegate = null;
            this.m_OnSTITradeUpdateDelegate = null;
            this.m_OnSTIOrderUpdateDelegate = null;
            this.m_OnSTIOrderRejectDelegate = null;
            this.m_OnSTIOrderConfirmDelegate = null;
            this.m_OnSTIShutdownDelegate = null;
            this.m_OnSTILinkSymChangeDelegate = null;
            this.m_OnSTIDropDelegate = null;
            this.m_OnSTITradeUpdateXMLDelegate = null;
            this.m_OnSTIOrderUpdateXMLDelegate = null;
            this.m_OnSTIOrderRejectXMLDelegate = null;
            this.m_OnSTIOrderConfirmXMLDelegate = null;
            this.m_OnSTIServiceDisconnectedDelegate = null;
        }
    }
}
