/*
 * Declares the COM event contracts the platform's sources raise, together with the managed shapes
 * used to handle them. Five dispatch-only interfaces list the callbacks by DispId. Each callback
 * has a delegate of identical signature, and each `_Event` interface exposes one .NET event per
 * callback, typed with that delegate. The `ComEventInterface` attribute on each `_Event` interface
 * names a source interface and an event provider class, so subscribing to an event on the
 * platform's object runs through that provider. Most updates come twice, as a struct by `[In] ref`
 * and as an XML `BSTR`; four empty sealed classes type the message callbacks.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace BraveNex
{
    /// <summary>
    /// This is a dispatch-only event interface, so the engine calls its members by DispId; the
    /// DispId values, not the order of declaration, must stay equal to those in the type library.
    /// </summary>
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [Guid("52DA1024-3469-4260-9A71-E5ED514383B7")]
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface _ISTIPositionEvents
    {
        /// <summary>
        /// PreserveSig keeps the raw signature without HRESULT translation; OnSTIShutdown and all
        /// of _ISTIQuoteEvents leave it off, so those members have the default signature handling.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(1)]
        void OnSTIPositionUpdate([In]ref structSTIPositionUpdate structPositionUpdate);

        /// <summary>
        /// Shutdown takes no arguments and has no XML twin, so DispIds 1 and 3 form the only
        /// record/XML pair in this interface.
        /// </summary>
        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void OnSTIShutdown();

        /// <summary>
        /// The `BSTR` arrives as a managed string built on the way in. With `[In]` on the ref
        /// parameter, a handler that assigns a new string does not send it back to the source.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall)]
        [DispId(3)]
        void OnSTIPositionUpdateXML([In][MarshalAs(UnmanagedType.BStr)] ref string bstrPosition);
    }

    /// <summary>
    /// These delegates are the managed handler shapes for the events above; each one's parameters
    /// and marshalling attributes must match its interface method exactly.
    /// </summary>
    [ComVisible(false)]
    public delegate void _ISTIPositionEvents_OnSTIPositionUpdateEventHandler([In] ref structSTIPositionUpdate structPositionUpdate);

    /// <summary>
    /// Keeps the same `MarshalAs BStr` and `[In] ref` as `OnSTIPositionUpdateXML`, so a handler of
    /// this type matches the interface method without any conversion.
    /// </summary>
    [ComVisible(false)]
    public delegate void _ISTIPositionEvents_OnSTIPositionUpdateXMLEventHandler([In][MarshalAs(UnmanagedType.BStr)] ref string bstrPosition);

    /// <summary>
    /// The quote interface declares its own OnSTIShutdown with DispId 3, so a client that sinks
    /// both event interfaces gets a separate shutdown call from each.
    /// </summary>
    [ComVisible(false)]
    public delegate void _ISTIPositionEvents_OnSTIShutdownEventHandler();

    /// <summary>
    /// Here DispIds 1 to 17 are fixed by the engine; a record callback and its XML twin carry the
    /// same event, so a client usually handles only one form of each.
    /// </summary>
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [Guid("7482011F-7414-460B-92A8-693F1FDB8C27")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    [ComImport]
    public interface _ISTIQuoteEvents
    {
        /// <summary>
        /// DispIds 1 and 2 carry the quote update and snapshot as records by `[In] ref`; their XML
        /// forms sit at DispIds 7 and 8.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1)]
        void OnSTIQuoteUpdate([In]ref structSTIQuoteUpdate structQuoteUpdate);

        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void OnSTIQuoteSnap([In]ref structSTIQuoteSnap structQuoteSnap);

        /// <summary>
        /// Shutdown holds DispId 3 in the middle of the record callbacks rather than at the end.
        /// The first record callbacks therefore run 1, 2, 4, 5, 6, and no new member may reuse 3.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(3)]
        void OnSTIShutdown();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(4)]
        void OnSTIQuoteRqst([In]ref structSTIQuoteRqst structQuoteRqst);

        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void OnSTIGreeksUpdate([In]ref structSTIGreeksUpdate structGreeksUpdate);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(6)]
        void OnSTINewsUpdate([In]ref structSTINewsUpdate structNewsUpdate);

        /// <summary>
        /// XML callbacks 7 to 11 follow the record callbacks 1, 2, 4, 5 and 6 in the same order;
        /// shutdown at 3 has no twin.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(7)]
        void OnSTIQuoteUpdateXML([In][MarshalAs(UnmanagedType.BStr)] ref string bstrQuote);

        /// <summary>
        /// This has the same `BSTR` by `[In] ref` shape as every XML callback here, so only the
        /// DispId tells the snapshot form apart from the update form at 7.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(8)]
        void OnSTIQuoteSnapXML([In][MarshalAs(UnmanagedType.BStr)] ref string bstrQuote);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(9)]
        void OnSTIQuoteRqstXML([In][MarshalAs(UnmanagedType.BStr)] ref string bstrQuote);

        /// <summary>
        /// Every XML callback in this interface names its parameter `bstrQuote`. The engine reaches
        /// members by DispId, so the name plays no part in which method runs.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(10)]
        void OnSTIGreeksUpdateXML([In][MarshalAs(UnmanagedType.BStr)] ref string bstrQuote);

        [DispId(11)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void OnSTINewsUpdateXML([In][MarshalAs(UnmanagedType.BStr)] ref string bstrQuote);

        /// <summary>
        /// From DispId 12 on, each record callback sits directly before its XML twin: 12 and 13, 14
        /// and 15, 16 and 17.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(12)]
        void OnSTIL2Update([In]ref structSTIL2Update structL2Update);

        [DispId(13)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void OnSTIL2UpdateXML([In][MarshalAs(UnmanagedType.BStr)] ref string bstrQuote);

        /// <summary>
        /// The SafeArray holds VT_RECORD elements of structSTIL2Update, so the struct's field order
        /// and packing must match the COM record type exactly or each element is misread; the array
        /// is passed by reference and may be empty.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(14)]
        void OnSTIL2Reply([In][MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_RECORD, SafeArrayUserDefinedSubType = typeof(structSTIL2Update))] ref Array arrayL2Update);

        /// <summary>
        /// The XML twin of the L2 reply takes one `BSTR` rather than a `SafeArray`, so a handler of
        /// this form gets no element count from the marshaller and reads the reply from the string.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(15)]
        void OnSTIL2ReplyXML([In][MarshalAs(UnmanagedType.BStr)] ref string bstrQuote);

        /// <summary>
        /// The scanner record at 16 is the highest record DispId; its XML twin at 17 is the last
        /// slot of the interface.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(16)]
        void OnSTIScannerUpdate([In]ref structSTIScannerUpdate structScannerUpdate);

        [DispId(17)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void OnSTIScannerUpdateXML([In][MarshalAs(UnmanagedType.BStr)] ref string bstrQuote);
    }

    /// <summary>
    /// `ComVisible(false)` keeps these delegates out of anything the assembly exposes to COM, which
    /// reaches sinks only through the interface methods. The quote delegates are declared
    /// alphabetically; this has no effect, since each event names its own delegate type.
    /// </summary>
    [ComVisible(false)]
    public delegate void _ISTIQuoteEvents_OnSTIGreeksUpdateEventHandler([In] ref structSTIGreeksUpdate structGreeksUpdate);

    [ComVisible(false)]
    public delegate void _ISTIQuoteEvents_OnSTIGreeksUpdateXMLEventHandler([In][MarshalAs(UnmanagedType.BStr)] ref string bstrQuote);

    /// <summary>
    /// The marshalling attributes repeat the SafeArray of structSTIL2Update records from
    /// OnSTIL2Reply so that both signatures stay identical.
    /// </summary>
    [ComVisible(false)]
    public delegate void _ISTIQuoteEvents_OnSTIL2ReplyEventHandler([In][MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_RECORD, SafeArrayUserDefinedSubType = typeof(structSTIL2Update))] ref Array arrayL2Update);

    [ComVisible(false)]
    public delegate void _ISTIQuoteEvents_OnSTIL2ReplyXMLEventHandler([In][MarshalAs(UnmanagedType.BStr)] ref string bstrQuote);

    [ComVisible(false)]
    public delegate void _ISTIQuoteEvents_OnSTIL2UpdateEventHandler([In] ref structSTIL2Update structL2Update);

    [ComVisible(false)]
    public delegate void _ISTIQuoteEvents_OnSTIL2UpdateXMLEventHandler([In][MarshalAs(UnmanagedType.BStr)] ref string bstrQuote);

    [ComVisible(false)]
    public delegate void _ISTIQuoteEvents_OnSTINewsUpdateEventHandler([In] ref structSTINewsUpdate structNewsUpdate);

    [ComVisible(false)]
    public delegate void _ISTIQuoteEvents_OnSTINewsUpdateXMLEventHandler([In][MarshalAs(UnmanagedType.BStr)] ref string bstrQuote);

    [ComVisible(false)]
    public delegate void _ISTIQuoteEvents_OnSTIQuoteRqstEventHandler([In] ref structSTIQuoteRqst structQuoteRqst);

    [ComVisible(false)]
    public delegate void _ISTIQuoteEvents_OnSTIQuoteRqstXMLEventHandler([In][MarshalAs(UnmanagedType.BStr)] ref string bstrQuote);

    [ComVisible(false)]
    public delegate void _ISTIQuoteEvents_OnSTIQuoteSnapEventHandler([In] ref structSTIQuoteSnap structQuoteSnap);

    [ComVisible(false)]
    public delegate void _ISTIQuoteEvents_OnSTIQuoteSnapXMLEventHandler([In][MarshalAs(UnmanagedType.BStr)] ref string bstrQuote);

    [ComVisible(false)]
    public delegate void _ISTIQuoteEvents_OnSTIQuoteUpdateEventHandler([In] ref structSTIQuoteUpdate structQuoteUpdate);

    [ComVisible(false)]
    public delegate void _ISTIQuoteEvents_OnSTIQuoteUpdateXMLEventHandler([In][MarshalAs(UnmanagedType.BStr)] ref string bstrQuote);

    [ComVisible(false)]
    public delegate void _ISTIQuoteEvents_OnSTIScannerUpdateEventHandler([In] ref structSTIScannerUpdate structScannerUpdate);

    [ComVisible(false)]
    public delegate void _ISTIQuoteEvents_OnSTIScannerUpdateXMLEventHandler([In][MarshalAs(UnmanagedType.BStr)] ref string bstrQuote);

    /// <summary>
    /// This delegate has the same shape as the position, book, order and account shutdown delegates
    /// but is a separate type. A handler method fits any of them, but a delegate instance of one
    /// type cannot be added to another type's event.
    /// </summary>
    [ComVisible(false)]
    public delegate void _ISTIQuoteEvents_OnSTIShutdownEventHandler();

    /// <summary>
    /// Dispatch-only book events; the Guid is the IID the book provider asks the container for, and the DispIds follow the order of the sink helper's methods.
    /// </summary>
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [Guid("9DB44389-EC8C-4DE9-BD52-843C33D67484")]
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface _ISTIBookEvents
    {
        /// <summary>
        /// The book update record sits at DispId 1, with its XML twin at 3 and shutdown between
        /// them at 2.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1)]
        void OnSTIBookUpdate([In]ref structSTIBookUpdate structBookUpdate);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(2)]
        void OnSTIShutdown();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(3)]
        void OnSTIBookUpdateXML([In][MarshalAs(UnmanagedType.BStr)] ref string bstrBook);
    }

    /// <summary>
    /// The three book delegates repeat the interface signatures, including `[In] ref` and
    /// `MarshalAs BStr`, in DispId order.
    /// </summary>
    [ComVisible(false)]
    public delegate void _ISTIBookEvents_OnSTIBookUpdateEventHandler([In] ref structSTIBookUpdate structBookUpdate);

    [ComVisible(false)]
    public delegate void _ISTIBookEvents_OnSTIShutdownEventHandler();

    [ComVisible(false)]
    public delegate void _ISTIBookEvents_OnSTIBookUpdateXMLEventHandler([In][MarshalAs(UnmanagedType.BStr)] ref string bstrBook);

    /// <summary>
    /// The message objects of the order and trade events. The events hand them on as they come;
    /// nothing here reads a member of them.
    /// </summary>
    public sealed class STITradeUpdateMsg
    {
    }

    public sealed class STIOrderUpdateMsg
    {
    }

    public sealed class STIOrderRejectMsg
    {
    }

    public sealed class STIOrderConfirmMsg
    {
    }

    /// <summary>
    /// Dispatch-only order and trade events; each record callback has an XML twin, and the message callbacks pass the platform's message objects.
    /// </summary>
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [Guid("192B9F3E-DF39-41A5-95E0-0333B061CAB8")]
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface _ISTIEventsEvents
    {
        /// <summary>
        /// DispIds 1 to 4 pass a message object by value as a COM interface pointer (`MarshalAs
        /// Interface`), with no ref and no struct.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1)]
        void OnSTITradeUpdateMsg([In][MarshalAs(UnmanagedType.Interface)] STITradeUpdateMsg oTradeUpdateMsg);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(2)]
        void OnSTIOrderUpdateMsg([In][MarshalAs(UnmanagedType.Interface)] STIOrderUpdateMsg oOrderUpdateMsg);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(3)]
        void OnSTIOrderRejectMsg([In][MarshalAs(UnmanagedType.Interface)] STIOrderRejectMsg oOrderRejectMsg);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(4)]
        void OnSTIOrderConfirmMsg([In][MarshalAs(UnmanagedType.Interface)] STIOrderConfirmMsg oOrderConfirmMsg);

        /// <summary>
        /// Record callbacks 5 to 8 repeat the trade, order update, reject and confirm sequence of 1
        /// to 4, with structs by `[In] ref`; the XML callbacks 12 to 15 repeat it once more.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(5)]
        void OnSTITradeUpdate([In]ref structSTITradeUpdate structTradeUpdate);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(6)]
        void OnSTIOrderUpdate([In]ref structSTIOrderUpdate structOrderUpdate);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(7)]
        void OnSTIOrderReject([In]ref structSTIOrderReject structOrderReject);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(8)]
        void OnSTIOrderConfirm([In]ref structSTIOrderConfirm structOrderConfirm);

        /// <summary>
        /// Shutdown sits at DispId 9 here, after the eight message and record callbacks and before
        /// the link and drop callbacks.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(9)]
        void OnSTIShutdown();

        /// <summary>
        /// Link symbol change and drop, at 10 and 11, have record forms only; no XML or message
        /// twin is declared for either.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(10)]
        void OnSTILinkSymChange([In]ref structSTILink structLink);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(11)]
        void OnSTIDrop([In]ref structSTIDrop structDrop);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(12)]
        void OnSTITradeUpdateXML([In][MarshalAs(UnmanagedType.BStr)] ref string bstrTrade);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(13)]
        void OnSTIOrderUpdateXML([In][MarshalAs(UnmanagedType.BStr)] ref string bstrOrder);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(14)]
        void OnSTIOrderRejectXML([In][MarshalAs(UnmanagedType.BStr)] ref string bstrOrder);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(15)]
        void OnSTIOrderConfirmXML([In][MarshalAs(UnmanagedType.BStr)] ref string bstrOrder);

        /// <summary>
        /// Service disconnected takes no arguments and has its own DispId 16, apart from shutdown
        /// at 9, so the two reach different handlers.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(16)]
        void OnSTIServiceDisconnected();
    }

    /// <summary>
    /// These delegates follow DispId order, unlike the alphabetical quote delegates. Each message
    /// delegate repeats `MarshalAs Interface` so its parameter is marshalled as the interface
    /// method's is.
    /// </summary>
    [ComVisible(false)]
    public delegate void _ISTIEventsEvents_OnSTITradeUpdateMsgEventHandler([In][MarshalAs(UnmanagedType.Interface)] STITradeUpdateMsg oTradeUpdateMsg);

    [ComVisible(false)]
    public delegate void _ISTIEventsEvents_OnSTIOrderUpdateMsgEventHandler([In][MarshalAs(UnmanagedType.Interface)] STIOrderUpdateMsg oOrderUpdateMsg);

    [ComVisible(false)]
    public delegate void _ISTIEventsEvents_OnSTIOrderRejectMsgEventHandler([In][MarshalAs(UnmanagedType.Interface)] STIOrderRejectMsg oOrderRejectMsg);

    [ComVisible(false)]
    public delegate void _ISTIEventsEvents_OnSTIOrderConfirmMsgEventHandler([In][MarshalAs(UnmanagedType.Interface)] STIOrderConfirmMsg oOrderConfirmMsg);

    [ComVisible(false)]
    public delegate void _ISTIEventsEvents_OnSTITradeUpdateEventHandler([In] ref structSTITradeUpdate structTradeUpdate);

    [ComVisible(false)]
    public delegate void _ISTIEventsEvents_OnSTIOrderUpdateEventHandler([In] ref structSTIOrderUpdate structOrderUpdate);

    [ComVisible(false)]
    public delegate void _ISTIEventsEvents_OnSTIOrderRejectEventHandler([In] ref structSTIOrderReject structOrderReject);

    [ComVisible(false)]
    public delegate void _ISTIEventsEvents_OnSTIOrderConfirmEventHandler([In] ref structSTIOrderConfirm structOrderConfirm);

    [ComVisible(false)]
    public delegate void _ISTIEventsEvents_OnSTIShutdownEventHandler();

    [ComVisible(false)]
    public delegate void _ISTIEventsEvents_OnSTILinkSymChangeEventHandler([In] ref structSTILink structLink);

    [ComVisible(false)]
    public delegate void _ISTIEventsEvents_OnSTIDropEventHandler([In] ref structSTIDrop structDrop);

    [ComVisible(false)]
    public delegate void _ISTIEventsEvents_OnSTITradeUpdateXMLEventHandler([In][MarshalAs(UnmanagedType.BStr)] ref string bstrTrade);

    [ComVisible(false)]
    public delegate void _ISTIEventsEvents_OnSTIOrderUpdateXMLEventHandler([In][MarshalAs(UnmanagedType.BStr)] ref string bstrOrder);

    [ComVisible(false)]
    public delegate void _ISTIEventsEvents_OnSTIOrderRejectXMLEventHandler([In][MarshalAs(UnmanagedType.BStr)] ref string bstrOrder);

    [ComVisible(false)]
    public delegate void _ISTIEventsEvents_OnSTIOrderConfirmXMLEventHandler([In][MarshalAs(UnmanagedType.BStr)] ref string bstrOrder);

    [ComVisible(false)]
    public delegate void _ISTIEventsEvents_OnSTIServiceDisconnectedEventHandler();

    /// <summary>
    /// Dispatch-only account maintenance events, in the order of the account sink helper's methods.
    /// </summary>
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [Guid("66246B80-4EBA-11DE-8A39-0800200C9A66")]
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface _ISTIAcctMaintEvents
    {
        /// <summary>
        /// Account maintenance uses the same three-slot layout as the position and book interfaces:
        /// record at 1, shutdown at 2, XML at 3.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1)]
        void OnSTIAcctUpdate([In]ref structSTIAcctUpdate structAcctUpdate);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(2)]
        void OnSTIShutdown();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(3)]
        void OnSTIAcctUpdateXML([In][MarshalAs(UnmanagedType.BStr)] ref string bstrAcct);
    }

    [ComVisible(false)]
    public delegate void _ISTIAcctMaintEvents_OnSTIAcctUpdateEventHandler([In] ref structSTIAcctUpdate structAcctUpdate);

    [ComVisible(false)]
    public delegate void _ISTIAcctMaintEvents_OnSTIShutdownEventHandler();

    [ComVisible(false)]
    public delegate void _ISTIAcctMaintEvents_OnSTIAcctUpdateXMLEventHandler([In][MarshalAs(UnmanagedType.BStr)] ref string bstrAcct);

    /// <summary>
    /// The managed events of the quote source; the attribute names the provider that the runtime creates over the COM object to join a handler to its connection point.
    /// </summary>
    [ComEventInterface(typeof(_ISTIQuoteEvents), typeof(_ISTIQuoteEvents_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ComVisible(false)]
    public interface _ISTIQuoteEvents_Event
    {
        /// <summary>
        /// The events follow the DispId order of `_ISTIQuoteEvents` from 1 to 17, each typed with
        /// the delegate declared for the matching callback.
        /// </summary>
        event _ISTIQuoteEvents_OnSTIQuoteUpdateEventHandler OnSTIQuoteUpdate;

        event _ISTIQuoteEvents_OnSTIQuoteSnapEventHandler OnSTIQuoteSnap;

        /// <summary>
        /// Shutdown is typed with the quote interface's own shutdown delegate. Each other `_Event`
        /// interface uses its own, so one delegate instance cannot serve them all.
        /// </summary>
        event _ISTIQuoteEvents_OnSTIShutdownEventHandler OnSTIShutdown;

        event _ISTIQuoteEvents_OnSTIQuoteRqstEventHandler OnSTIQuoteRqst;

        event _ISTIQuoteEvents_OnSTIGreeksUpdateEventHandler OnSTIGreeksUpdate;

        event _ISTIQuoteEvents_OnSTINewsUpdateEventHandler OnSTINewsUpdate;

        event _ISTIQuoteEvents_OnSTIQuoteUpdateXMLEventHandler OnSTIQuoteUpdateXML;

        event _ISTIQuoteEvents_OnSTIQuoteSnapXMLEventHandler OnSTIQuoteSnapXML;

        event _ISTIQuoteEvents_OnSTIQuoteRqstXMLEventHandler OnSTIQuoteRqstXML;

        event _ISTIQuoteEvents_OnSTIGreeksUpdateXMLEventHandler OnSTIGreeksUpdateXML;

        event _ISTIQuoteEvents_OnSTINewsUpdateXMLEventHandler OnSTINewsUpdateXML;

        event _ISTIQuoteEvents_OnSTIL2UpdateEventHandler OnSTIL2Update;

        event _ISTIQuoteEvents_OnSTIL2UpdateXMLEventHandler OnSTIL2UpdateXML;

        /// <summary>
        /// A handler of this event receives a `System.Array` whose elements are `structSTIL2Update`
        /// values; it must cast or enumerate them itself.
        /// </summary>
        event _ISTIQuoteEvents_OnSTIL2ReplyEventHandler OnSTIL2Reply;

        event _ISTIQuoteEvents_OnSTIL2ReplyXMLEventHandler OnSTIL2ReplyXML;

        event _ISTIQuoteEvents_OnSTIScannerUpdateEventHandler OnSTIScannerUpdate;

        event _ISTIQuoteEvents_OnSTIScannerUpdateXMLEventHandler OnSTIScannerUpdateXML;
    }

    /// <summary>
    /// The managed events of the position source.
    /// </summary>
    [ComEventInterface(typeof(_ISTIPositionEvents), typeof(_ISTIPositionEvents_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ComVisible(false)]
    public interface _ISTIPositionEvents_Event
    {
        /// <summary>
        /// Three events, in the DispId order of `_ISTIPositionEvents`.
        /// </summary>
        event _ISTIPositionEvents_OnSTIPositionUpdateEventHandler OnSTIPositionUpdate;

        event _ISTIPositionEvents_OnSTIShutdownEventHandler OnSTIShutdown;

        event _ISTIPositionEvents_OnSTIPositionUpdateXMLEventHandler OnSTIPositionUpdateXML;
    }

    /// <summary>
    /// The managed events of the book source.
    /// </summary>
    [ComEventInterface(typeof(_ISTIBookEvents), typeof(_ISTIBookEvents_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ComVisible(false)]
    public interface _ISTIBookEvents_Event
    {
        event _ISTIBookEvents_OnSTIBookUpdateEventHandler OnSTIBookUpdate;

        event _ISTIBookEvents_OnSTIShutdownEventHandler OnSTIShutdown;

        event _ISTIBookEvents_OnSTIBookUpdateXMLEventHandler OnSTIBookUpdateXML;
    }

    /// <summary>
    /// The managed events of the order and trade source.
    /// </summary>
    [ComEventInterface(typeof(_ISTIEventsEvents), typeof(_ISTIEventsEvents_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ComVisible(false)]
    public interface _ISTIEventsEvents_Event
    {
        /// <summary>
        /// Sixteen events, one per callback of `_ISTIEventsEvents` in DispId order. The four
        /// message events pass the message objects; the rest pass records, XML strings or nothing.
        /// </summary>
        event _ISTIEventsEvents_OnSTITradeUpdateMsgEventHandler OnSTITradeUpdateMsg;

        event _ISTIEventsEvents_OnSTIOrderUpdateMsgEventHandler OnSTIOrderUpdateMsg;

        event _ISTIEventsEvents_OnSTIOrderRejectMsgEventHandler OnSTIOrderRejectMsg;

        event _ISTIEventsEvents_OnSTIOrderConfirmMsgEventHandler OnSTIOrderConfirmMsg;

        event _ISTIEventsEvents_OnSTITradeUpdateEventHandler OnSTITradeUpdate;

        event _ISTIEventsEvents_OnSTIOrderUpdateEventHandler OnSTIOrderUpdate;

        event _ISTIEventsEvents_OnSTIOrderRejectEventHandler OnSTIOrderReject;

        event _ISTIEventsEvents_OnSTIOrderConfirmEventHandler OnSTIOrderConfirm;

        event _ISTIEventsEvents_OnSTIShutdownEventHandler OnSTIShutdown;

        event _ISTIEventsEvents_OnSTILinkSymChangeEventHandler OnSTILinkSymChange;

        event _ISTIEventsEvents_OnSTIDropEventHandler OnSTIDrop;

        event _ISTIEventsEvents_OnSTITradeUpdateXMLEventHandler OnSTITradeUpdateXML;

        event _ISTIEventsEvents_OnSTIOrderUpdateXMLEventHandler OnSTIOrderUpdateXML;

        event _ISTIEventsEvents_OnSTIOrderRejectXMLEventHandler OnSTIOrderRejectXML;

        event _ISTIEventsEvents_OnSTIOrderConfirmXMLEventHandler OnSTIOrderConfirmXML;

        /// <summary>
        /// Service disconnected is a distinct event from `OnSTIShutdown` above, with its own
        /// no-argument delegate type.
        /// </summary>
        event _ISTIEventsEvents_OnSTIServiceDisconnectedEventHandler OnSTIServiceDisconnected;
    }

    /// <summary>
    /// The managed events of the account maintenance source.
    /// </summary>
    [ComEventInterface(typeof(_ISTIAcctMaintEvents), typeof(_ISTIAcctMaintEvents_EventProvider))]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ComVisible(false)]
    public interface _ISTIAcctMaintEvents_Event
    {
        /// <summary>
        /// Three account events, matching DispIds 1 to 3 of `_ISTIAcctMaintEvents`.
        /// </summary>
        event _ISTIAcctMaintEvents_OnSTIAcctUpdateEventHandler OnSTIAcctUpdate;

        event _ISTIAcctMaintEvents_OnSTIShutdownEventHandler OnSTIShutdown;

        event _ISTIAcctMaintEvents_OnSTIAcctUpdateXMLEventHandler OnSTIAcctUpdateXML;
    }
}
