/*
 * Declares a COM dual interface to the host application for several tasks: switching a link
 * group's symbol, reading trader, destination and server-time data, checking whether the API is
 * enabled, setting XML mode and sending message boxes. Strings cross as BSTRs, and lists return
 * through SAFEARRAYs passed by reference.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using BraveNex;

namespace BraveNex
{
	[ComImport, Guid("4C21CF91-E578-460A-9AA5-F95A24D7B69A"), TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
	public interface ISTIApp
	{
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1)]
		void SwitchLinkGroupSymbol([In] int nLinkGroup, [MarshalAs(UnmanagedType.BStr), In] string bstrSym, [MarshalAs(UnmanagedType.BStr), In] string bstrExch);
		[MethodImpl(MethodImplOptions.InternalCall), DispId(2)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetTraderName();
		[MethodImpl(MethodImplOptions.InternalCall), DispId(3)]
		int GetDestinationList([In, Out] ref Array arrayDests);
		/// <summary>
		/// The bool return marshals as a COM boolean under default interop rules.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(4)]
		bool IsApiEnabled();
		[MethodImpl(MethodImplOptions.InternalCall), DispId(5)]
		void SetModeXML([In] bool bXML);
		[MethodImpl(MethodImplOptions.InternalCall), DispId(6)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GetServerTime();
		[MethodImpl(MethodImplOptions.InternalCall), DispId(7)]
		int SendMessageBox([MarshalAs(UnmanagedType.BStr), In] string bstrTrader, [MarshalAs(UnmanagedType.BStr), In] string bstrText);
		[MethodImpl(MethodImplOptions.InternalCall), DispId(8)]
		int GetTraderList([MarshalAs(UnmanagedType.BStr), In] string bstrAccount, [In, Out] ref Array arrayTraders);
		/// <summary>
		/// Takes its input as one structStiLinkGroup passed by reference rather than as separate
		/// arguments.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(9)]
		void SwitchLinkGroupSymbolEx([In] ref structStiLinkGroup pStruct);
	}

}
