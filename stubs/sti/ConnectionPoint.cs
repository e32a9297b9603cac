// Stands in for: a connection point of the trading platform's COM objects, the native
// IConnectionPoint that FindConnectionPoint hands out. Every provider releases it with
// Marshal.ReleaseComObject, which takes only a runtime-callable wrapper, so it is a real COM object
// to Mono: a native block whose vtable holds function pointers of managed delegates, wrapped with
// Marshal.GetObjectForIUnknown.
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

namespace BraveNex
{
    internal sealed class ConnectionPoint
    {
        [UnmanagedFunctionPointer(CallingConvention.StdCall)] delegate int QueryInterfaceFn(IntPtr self, ref Guid iid, out IntPtr ppv);
        [UnmanagedFunctionPointer(CallingConvention.StdCall)] delegate uint RefFn(IntPtr self);
        [UnmanagedFunctionPointer(CallingConvention.StdCall)] delegate int GetInterfaceFn(IntPtr self, out Guid iid);
        [UnmanagedFunctionPointer(CallingConvention.StdCall)] delegate int GetPointerFn(IntPtr self, out IntPtr pp);
        [UnmanagedFunctionPointer(CallingConvention.StdCall)] delegate int AdviseFn(IntPtr self, IntPtr pUnkSink, out int cookie);
        [UnmanagedFunctionPointer(CallingConvention.StdCall)] delegate int UnadviseFn(IntPtr self, int cookie);

        internal const int S_OK = 0, E_NOTIMPL = unchecked((int)0x80004001), E_NOINTERFACE = unchecked((int)0x80004002),
            E_POINTER = unchecked((int)0x80004003), CONNECT_E_NOCONNECTION = unchecked((int)0x80040200),
            CONNECT_E_CANNOTCONNECT = unchecked((int)0x80040202);
        static readonly Guid IID_IUnknown = new Guid("00000000-0000-0000-C000-000000000046");
        static readonly Guid IID_IConnectionPoint = new Guid("B196B286-BAB4-101A-B69C-00AA00341D07");

        // Native code may call these at any time, so the delegates, the vtable, every block and the
        // objects behind them stay alive for the life of the process. A block is [vtable][index].
        static readonly List<ConnectionPoint> all = new List<ConnectionPoint>();
        static readonly Delegate[] methods =
        {
            new QueryInterfaceFn(QueryInterface), new RefFn(AddRef), new RefFn(Release),
            new GetInterfaceFn(GetConnectionInterface), new GetPointerFn(NotImplemented),
            new AdviseFn(Advise), new UnadviseFn(Unadvise), new GetPointerFn(NotImplemented),
        };
        static readonly IntPtr vtable = MakeVtable();

        readonly IntPtr block;
        internal readonly Type Interface;
        readonly List<KeyValuePair<int, object>> sinks = new List<KeyValuePair<int, object>>();
        int refs, nextCookie;
        internal int Releases;

        internal ConnectionPoint(Type eventInterface)
        {
            Interface = eventInterface;
            block = Marshal.AllocHGlobal(2 * IntPtr.Size);
            lock (all)
            {
                Marshal.WriteIntPtr(block, vtable);
                Marshal.WriteIntPtr(block, IntPtr.Size, (IntPtr)all.Count);
                all.Add(this);
            }
        }

        /// <summary>A fresh runtime-callable wrapper over this connection point.</summary>
        internal IConnectionPoint Wrap()
        {
            AddRef(block);
            try { return (IConnectionPoint)Marshal.GetObjectForIUnknown(block); }
            finally { Marshal.Release(block); }
        }

        internal int SinkCount { get { lock (sinks) return sinks.Count; } }

        /// <summary>A copy of the sinks, so a handler may unadvise while an event is raised.</summary>
        internal object[] Sinks()
        {
            lock (sinks) return sinks.ConvertAll(s => s.Value).ToArray();
        }

        static IntPtr MakeVtable()
        {
            IntPtr table = Marshal.AllocHGlobal(methods.Length * IntPtr.Size);
            for (int i = 0; i < methods.Length; i++)
                Marshal.WriteIntPtr(table, i * IntPtr.Size, Marshal.GetFunctionPointerForDelegate(methods[i]));
            return table;
        }

        static ConnectionPoint Of(IntPtr self)
        {
            lock (all) return all[(int)Marshal.ReadIntPtr(self, IntPtr.Size)];
        }

        static int QueryInterface(IntPtr self, ref Guid iid, out IntPtr ppv)
        {
            if (iid == IID_IUnknown || iid == IID_IConnectionPoint)
            {
                AddRef(self);
                ppv = self;
                return S_OK;
            }
            ppv = IntPtr.Zero;
            return E_NOINTERFACE;
        }

        static uint AddRef(IntPtr self)
        {
            ConnectionPoint cp = Of(self);
            lock (cp.sinks) return (uint)++cp.refs;
        }

        static uint Release(IntPtr self)
        {
            ConnectionPoint cp = Of(self);
            lock (cp.sinks)
            {
                if (cp.refs > 0 && --cp.refs == 0)
                    cp.Releases++;
                return (uint)cp.refs;
            }
        }

        static int GetConnectionInterface(IntPtr self, out Guid iid)
        {
            iid = Of(self).Interface.GUID;
            return S_OK;
        }

        static int NotImplemented(IntPtr self, out IntPtr pp)
        {
            pp = IntPtr.Zero;
            return E_NOTIMPL;
        }

        static int Advise(IntPtr self, IntPtr pUnkSink, out int cookie)
        {
            cookie = 0;
            if (pUnkSink == IntPtr.Zero)
                return E_POINTER;
            try
            {
                ConnectionPoint cp = Of(self);
                // For a sink made in this process Mono hands back the managed sink helper itself.
                object sink = Marshal.GetObjectForIUnknown(pUnkSink);
                if (!cp.Interface.IsInstanceOfType(sink))
                    return CONNECT_E_CANNOTCONNECT;
                lock (cp.sinks)
                {
                    cookie = ++cp.nextCookie;
                    cp.sinks.Add(new KeyValuePair<int, object>(cookie, sink));
                }
                return S_OK;
            }
            catch (Exception e)
            {
                return Marshal.GetHRForException(e);
            }
        }

        static int Unadvise(IntPtr self, int cookie)
        {
            ConnectionPoint cp = Of(self);
            lock (cp.sinks)
                return cp.sinks.RemoveAll(s => s.Key == cookie) > 0 ? S_OK : CONNECT_E_NOCONNECTION;
        }
    }
}
