/*
 * Declares a COM dual interface for account upkeep. A structSTIAcctUpdate is reset with
 * ClearAccountUpdateStruct, filled, and passed to MaintainAccount. Other members list accounts,
 * read one account's details and set symbol controls.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using BraveNex;

namespace BraveNex
{
	[ComImport, Guid("2265E0D0-4EB6-11DE-8A39-0800200C9A66"), TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
	public interface ISTIAcctMaint
	{
		/// <summary>
		/// Because the interface is ComImport, member order fixes the vtable slots for early-bound
		/// calls, while DispIds serve IDispatch callers.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1)]
		int MaintainAccount([In] ref structSTIAcctUpdate pAcctUpdate);
		[MethodImpl(MethodImplOptions.InternalCall), DispId(2)]
		void ClearAccountUpdateStruct([In, Out] ref structSTIAcctUpdate pAcctUpdate);
		[MethodImpl(MethodImplOptions.InternalCall), DispId(3)]
		int GetQueueCount();
		[MethodImpl(MethodImplOptions.InternalCall), DispId(4)]
		void Destroy();
		[MethodImpl(MethodImplOptions.InternalCall), DispId(5)]
		int GetAccountList([In, Out] ref Array arrayAccts);
		[MethodImpl(MethodImplOptions.InternalCall), DispId(6)]
		structSTIAcctUpdate GetAccountInfo([MarshalAs(UnmanagedType.BStr), In] string bstrAcct);
		[MethodImpl(MethodImplOptions.InternalCall), DispId(7)]
		int MaintainSymbolControl([In] ref structSTISymbolControl pSymbol);
	}

}
