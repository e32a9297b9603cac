/*
 * Declares a COM dual interface for order-book data. Callers register a symbol and book pair for
 * top-of-book messages, and can cancel one pair or all registrations. The current book can be read
 * as a BSTR or as a structSTIBookUpdate selected with a bBid flag. Queue-count and Destroy calls
 * complete it.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using BraveNex;

namespace BraveNex
{
	[ComImport, Guid("74871167-237A-458A-8809-DC75AC53994C"), TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
	public interface ISTIBook
	{
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1)]
		void RegisterForTopOfBookMsgs([MarshalAs(UnmanagedType.BStr), In] string bstrSymbol, [MarshalAs(UnmanagedType.BStr), In] string bstrBook);
		/// <summary>
		/// Unlike RegisterForTopOfBookMsgs, these parameters carry no [In] attribute, though
		/// by-value strings still marshal inward only.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(2)]
		void DeRegisterForTopOfBookMsgs([MarshalAs(UnmanagedType.BStr)] string bstrSymbol, [MarshalAs(UnmanagedType.BStr)] string bstrBook);
		[MethodImpl(MethodImplOptions.InternalCall), DispId(3)]
		void DeRegisterForAllTopOfBookMsgs();
		[MethodImpl(MethodImplOptions.InternalCall), DispId(4)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetBookInfo([MarshalAs(UnmanagedType.BStr), In] string bstrSymbol, [MarshalAs(UnmanagedType.BStr), In] string bstrBook);
		[MethodImpl(MethodImplOptions.InternalCall), DispId(5)]
		structSTIBookUpdate GetBookInfoStruct([In] bool bBid, [MarshalAs(UnmanagedType.BStr), In] string bstrSymbol, [MarshalAs(UnmanagedType.BStr), In] string bstrBook);
		[MethodImpl(MethodImplOptions.InternalCall), DispId(6)]
		int GetQueueCount();
		[MethodImpl(MethodImplOptions.InternalCall), DispId(7)]
		void Destroy();
	}

}
