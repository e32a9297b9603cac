/*
 * Declares a small COM dual interface whose three members take a struct-mode flag for order
 * events, return a queue count and destroy the object.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using BraveNex;

namespace BraveNex
{
	[ComImport, Guid("18A8B57B-D223-4796-9948-E2426ED7C9E7"), TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
	public interface ISTIEvents
	{
		[MethodImpl(MethodImplOptions.InternalCall), DispId(1)]
		void SetOrderEventsAsStructs([In] bool bStruct);
		[MethodImpl(MethodImplOptions.InternalCall), DispId(2)]
		int GetQueueCount();
		[MethodImpl(MethodImplOptions.InternalCall), DispId(3)]
		void Destroy();
	}

}
