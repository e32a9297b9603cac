// Stands in for: what every COM object of the trading platform is to a .NET client: an
// IConnectionPointContainer with one connection point per event interface it sources, and the
// runtime's joining of an `_Event` interface to the provider its [ComEventInterface] names.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Xml.Serialization;

namespace BraveNex
{
    public abstract class STIObject : IConnectionPointContainer, IDisposable
    {
        readonly Dictionary<Guid, ConnectionPoint> points = new Dictionary<Guid, ConnectionPoint>();
        readonly Dictionary<Type, object> providers = new Dictionary<Type, object>();
        readonly int run;

        /// <summary>Throws a COMException, as a failed COM activation does, while the platform is down.</summary>
        internal STIObject(params Type[] eventInterfaces)
        {
            foreach (Type t in eventInterfaces)
                points.Add(t.GUID, new ConnectionPoint(t));
            run = STIPlatform.Join(this);
        }

        internal bool Alive { get { return STIPlatform.IsCurrent(run); } }

        /// <summary>
        /// The object's `_Event` interface T: the provider named by T's [ComEventInterface], made once
        /// over this object as the runtime makes it over a COM object.
        /// </summary>
        public T Events<T>() where T : class
        {
            lock (providers)
            {
                object provider;
                if (!providers.TryGetValue(typeof(T), out provider))
                {
                    var attribute = (ComEventInterfaceAttribute)Attribute.GetCustomAttribute(typeof(T), typeof(ComEventInterfaceAttribute));
                    if (attribute == null)
                        throw new ArgumentException(typeof(T).Name + " has no [ComEventInterface].");
                    provider = Activator.CreateInstance(attribute.EventProvider,
                        BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null, new object[] { this }, null);
                    providers.Add(typeof(T), provider);
                }
                return (T)provider;
            }
        }

        /// <summary>How many sinks are advised on the connection point of this event interface.</summary>
        public int SinkCount(Type eventInterface) { return Point(eventInterface).SinkCount; }

        /// <summary>How many times every reference to that connection point was released.</summary>
        public int ConnectionPointReleases(Type eventInterface) { return Point(eventInterface).Releases; }

        /// <summary>Disposes the providers made over this object, as releasing the COM object does.</summary>
        public void Dispose()
        {
            object[] made;
            lock (providers)
            {
                made = new object[providers.Count];
                providers.Values.CopyTo(made, 0);
            }
            foreach (object provider in made)
                ((IDisposable)provider).Dispose();
        }

        void IConnectionPointContainer.FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP)
        {
            ConnectionPoint cp;
            if (!points.TryGetValue(riid, out cp))
                throw new COMException("No connection point for " + riid, ConnectionPoint.CONNECT_E_NOCONNECTION);
            ppCP = cp.Wrap();
        }

        void IConnectionPointContainer.EnumConnectionPoints(out IEnumConnectionPoints ppEnum)
        {
            throw new NotImplementedException();
        }

        ConnectionPoint Point(Type eventInterface)
        {
            ConnectionPoint cp;
            if (!points.TryGetValue(eventInterface.GUID, out cp))
                throw new ArgumentException(GetType().Name + " does not source " + eventInterface.Name);
            return cp;
        }

        /// <summary>Throws, as a call to a COM server that has gone does, when the platform run is over.</summary>
        internal void CheckAlive()
        {
            if (!Alive)
                throw new COMException("The RPC server is unavailable.", unchecked((int)0x800706BA));
        }

        /// <summary>
        /// Calls the event interface's method on every sink advised, in the order advised, on a copy
        /// of the list; each sink gets its own copy of the arguments.
        /// </summary>
        internal void RaiseEvent(Type eventInterface, string method, params object[] args)
        {
            MethodInfo m = eventInterface.GetMethod(method);
            if (m == null)
                throw new ArgumentException(eventInterface.Name + " has no " + method);
            foreach (object sink in Point(eventInterface).Sinks())
            {
                try { m.Invoke(sink, (object[])args.Clone()); }
                catch (TargetInvocationException e) { ExceptionDispatchInfo.Capture(e.InnerException).Throw(); }
            }
        }

        internal void RaiseShutdown()
        {
            foreach (ConnectionPoint cp in points.Values)
                RaiseEvent(cp.Interface, "OnSTIShutdown");
        }

        /// <summary>Sends a record as the event named, or as its XML twin in XML mode.</summary>
        internal void Send(Type eventInterface, string eventName, object record)
        {
            if (!Alive)
                return;
            if (STIPlatform.XmlMode)
                RaiseEvent(eventInterface, eventName + "XML", Xml(record));
            else
                RaiseEvent(eventInterface, eventName, record);
        }

        static readonly Dictionary<Type, XmlSerializer> serializers = new Dictionary<Type, XmlSerializer>();

        static string Xml(object record)
        {
            XmlSerializer s;
            lock (serializers)
                if (!serializers.TryGetValue(record.GetType(), out s))
                    serializers.Add(record.GetType(), s = new XmlSerializer(record.GetType()));
            var w = new StringWriter(CultureInfo.InvariantCulture);
            s.Serialize(w, record);
            return w.ToString();
        }
    }
}
