/*
 * Tests each event interface as a client reaches it: handlers go onto the platform's event object,
 * the platform raises the source interface's methods, and the tests check what the handlers logged
 * and how many sinks and connection-point releases the platform counts. Handler builds a delegate
 * that logs into the shared log, and Sample builds the argument that is raised. Tests run one at a
 * time, and xUnit makes a new ProviderTests instance for each test, so every test starts with a
 * fresh platform and an empty log.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace BraveNex.Tests
{
    /// <summary>
    /// Each of these five classes runs the whole ProviderTests suite against one event interface.
    /// </summary>
    public class QuoteEvents : ProviderTests<_ISTIQuoteEvents_Event> { }
    public class PositionEvents : ProviderTests<_ISTIPositionEvents_Event> { }
    public class BookEvents : ProviderTests<_ISTIBookEvents_Event> { }
    public class OrderAndTradeEvents : ProviderTests<_ISTIEventsEvents_Event> { }
    public class AccountEvents : ProviderTests<_ISTIAcctMaintEvents_Event> { }

    /// <summary>
    /// The tests of one event provider, reached as a client reaches it: through the `_Event`
    /// interface T of a platform object, whose events the platform raises on the advised sinks.
    /// </summary>
    public abstract class ProviderTests<T> where T : class
    {
        /// <summary>
        /// T must carry ComEventInterfaceAttribute. Without it the lookup returns null, and reading
        /// SourceInterface fails while the static field is being initialised.
        /// </summary>
        static readonly Type Source = ((ComEventInterfaceAttribute)Attribute.GetCustomAttribute(
            typeof(T), typeof(ComEventInterfaceAttribute))).SourceInterface;

        readonly STIEventSource platform = new STIEventSource();
        readonly T events;
        /// <summary>
        /// One log for every Recorder this instance creates: each entry pairs a handler's name with
        /// the argument it received, or null when there was none.
        /// </summary>
        readonly List<KeyValuePair<string, object>> log = new List<KeyValuePair<string, object>>();

        protected ProviderTests() { events = platform.Events<T>(); }

        int Sinks { get { return platform.SinkCount(Source); } }
        int Releases { get { return platform.ConnectionPointReleases(Source); } }
        string[] Heard() { return log.Select(e => e.Key).ToArray(); }

        [Fact]
        public void EveryEventReachesTheHandlerSubscribedToItAndNoOther()
        {
            MethodInfo[] raised = Source.GetMethods();
            // Each source method needs exactly one event. The loop below also depends on each
            // event having the same name as its source method, since it checks the logged name
            // against the method name.
            Assert.Equal(raised.Length, typeof(T).GetEvents().Length);
            foreach (EventInfo e in typeof(T).GetEvents())
                e.AddEventHandler(events, Handler(e, e.Name));
            foreach (MethodInfo m in raised)
            {
                log.Clear();
                object[] args = Sample(m);
                platform.Raise(Source, m.Name, args);
                // Exactly one entry must appear, so raising one method does not reach the handlers
                // of other events.
                var heard = Assert.Single(log);
                Assert.Equal(m.Name, heard.Key);
                // For a method with no arguments, both sides are null. Otherwise this compares the
                // sample with what the handler logged.
                Assert.Equal(args.FirstOrDefault(), heard.Value);
            }
        }

        [Fact]
        public void RemovingOneOfSeveralHandlersKeepsTheConnectionAndRemovingTheLastReleasesItUntilTheNextAdd()
        {
            foreach (EventInfo e in typeof(T).GetEvents())
            {
                // First needs a second event on T. If T has only one event, this throws.
                EventInfo other = typeof(T).GetEvents().First(x => x != e);
                Delegate mine = Handler(e, "mine"), theirs = Handler(other, "theirs");
                int released = Releases;
                other.AddEventHandler(events, theirs);
                e.AddEventHandler(events, mine);
                e.RemoveEventHandler(events, mine);
                // With handlers on two events and one of them removed, the count is still 1, so
                // handlers on different events share a single sink.
                Assert.Equal(1, Sinks);
                Assert.Equal(released, Releases);

                e.AddEventHandler(events, mine);
                other.RemoveEventHandler(events, theirs);
                e.RemoveEventHandler(events, mine);
                Assert.Equal(0, Sinks);
                // Only removing the last handler unadvises the sink and adds exactly one release
                // to the baseline.
                Assert.Equal(released + 1, Releases);

                log.Clear();
                e.AddEventHandler(events, mine);
                Assert.Equal(1, Sinks);
                platform.Raise(Source, e.Name, Sample(Source.GetMethod(e.Name)));
                Assert.Equal(new[] { "mine" }, Heard());
                e.RemoveEventHandler(events, mine);
            }
        }

        [Fact]
        public void RemovingAHandlerNeverAddedChangesNothing()
        {
            foreach (EventInfo e in typeof(T).GetEvents())
            {
                e.RemoveEventHandler(events, Handler(e, "never"));
                Delegate added = Handler(e, "added");
                e.AddEventHandler(events, added);
                int released = Releases;
                // Handler builds a new Recorder on every call, so this delegate never equals the
                // one that was added, and removing it must leave the sink and release count as
                // they were.
                e.RemoveEventHandler(events, Handler(e, "never"));
                Assert.Equal(1, Sinks);
                Assert.Equal(released, Releases);

                log.Clear();
                platform.Raise(Source, e.Name, Sample(Source.GetMethod(e.Name)));
                Assert.Equal(new[] { "added" }, Heard());
                e.RemoveEventHandler(events, added);
            }
        }

        /// <summary>
        /// The counts are absolute because the platform is new for this test. A second Dispose must
        /// not add a release, and raising after Dispose must reach no handler.
        /// </summary>
        [Fact]
        public void DisposeUnadvisesEverySinkAndReleasesTheConnection()
        {
            foreach (EventInfo e in typeof(T).GetEvents())
                e.AddEventHandler(events, Handler(e, e.Name));
            ((IDisposable)events).Dispose();
            Assert.Equal(0, Sinks);
            Assert.Equal(1, Releases);
            ((IDisposable)events).Dispose();
            Assert.Equal(1, Releases);
            platform.Raise(Source, "OnSTIShutdown");
            Assert.Empty(log);
        }

        /// <summary>What the platform passes with the event: a record or message object marked with
        /// the event's name where it has a string field, an XML string, an array, or nothing.</summary>
        static object[] Sample(MethodInfo m)
        {
            ParameterInfo[] ps = m.GetParameters();
            if (ps.Length == 0)
                return new object[0];
            Type t = ps[0].ParameterType.IsByRef ? ps[0].ParameterType.GetElementType() : ps[0].ParameterType;
            if (t == typeof(string))
                return new object[] { "<" + m.Name + "/>" };
            if (t == typeof(Array))
                return new object[] { new[] { m.Name } };
            object value = Activator.CreateInstance(t);
            // The name goes into the first string field, so samples differ from one event to the
            // next. SetValue changes the boxed copy held in value, and that copy is the one
            // returned.
            FieldInfo text = t.GetFields().FirstOrDefault(f => f.FieldType == typeof(string));
            if (text != null)
                text.SetValue(value, m.Name);
            return new[] { value };
        }

        /// <summary>A new handler for e that logs its name with what it got.</summary>
        Delegate Handler(EventInfo e, string name)
        {
            ParameterInfo[] ps = e.EventHandlerType.GetMethod("Invoke").GetParameters();
            // The Recorder method is chosen to match the handler's Invoke signature. By-ref
            // parameters close ByRef over the element type, so for example ref
            // structSTIQuoteUpdate becomes ByRef<structSTIQuoteUpdate>.
            MethodInfo m = ps.Length == 0 ? typeof(Recorder).GetMethod("None")
                : ps[0].ParameterType.IsByRef ? typeof(Recorder).GetMethod("ByRef").MakeGenericMethod(ps[0].ParameterType.GetElementType())
                : typeof(Recorder).GetMethod("ByValue").MakeGenericMethod(ps[0].ParameterType);
            return Delegate.CreateDelegate(e.EventHandlerType, new Recorder(name, log), m);
        }

        public sealed class Recorder
        {
            readonly string name;
            readonly List<KeyValuePair<string, object>> log;
            public Recorder(string name, List<KeyValuePair<string, object>> log) { this.name = name; this.log = log; }
            public void None() { log.Add(new KeyValuePair<string, object>(name, null)); }
            public void ByRef<A>(ref A a) { log.Add(new KeyValuePair<string, object>(name, a)); }
            public void ByValue<A>(A a) { log.Add(new KeyValuePair<string, object>(name, a)); }
        }
    }
}
