// Stands in for Excel's object model: the RTD interfaces an RTD server implements and calls
// (IRtdServer, IRTDUpdateEvent) and Excel's RTD engine behind =RTD(progId, server, topic, ...).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Runtime.InteropServices;
using System.Threading;

namespace Microsoft.Office.Interop.Excel
{
    public interface IRTDUpdateEvent
    {
        void UpdateNotify();
    }

    public interface IRtdServer
    {
        object ConnectData(int TopicID, ref Array Strings, ref bool GetNewValues);
        void DisconnectData(int TopicID);
        int Heartbeat();
        Array RefreshData(ref int TopicCount);
        int ServerStart(IRTDUpdateEvent CallbackObject);
        void ServerTerminate();
    }

    /// <summary>One topic: the cells whose RTD arguments are identical share it.</summary>
    internal sealed class Topic
    {
        public int Id;
        public string Key;
        public ServerSlot Slot;
        public object Value;
        public bool Refreshed;   // a refresh came in before ConnectData returned (thread pool)
        public readonly List<Cell> Cells = new List<Cell>();
    }

    /// <summary>A started server and the callback object it was given.</summary>
    internal sealed class ServerSlot : IRTDUpdateEvent
    {
        readonly RtdEngine engine;
        public readonly IRtdServer Server;
        public volatile bool Dead;
        int pending;

        public ServerSlot(RtdEngine e, IRtdServer s) { engine = e; Server = s; }

        /// <summary>From any thread, even inside ConnectData: never refreshes at once, but posts
        /// one RefreshData to the sheet's thread (the thread pool if no context was captured).</summary>
        public void UpdateNotify()
        {
            if (Dead || Interlocked.Exchange(ref pending, 1) == 1) return;
            var ctx = engine.App.Context;
            if (ctx != null) ctx.Post(_ => Run(), null);
            else ThreadPool.QueueUserWorkItem(_ => Run());
        }

        void Run()
        {
            Interlocked.Exchange(ref pending, 0);
            if (!Dead) engine.Refresh(this);
        }
    }

    internal sealed class RtdEngine
    {
        internal readonly Application App;
        readonly Dictionary<string, ServerSlot> servers = new Dictionary<string, ServerSlot>(StringComparer.OrdinalIgnoreCase);
        readonly Dictionary<string, Topic> byKey = new Dictionary<string, Topic>();
        readonly Dictionary<int, Topic> byId = new Dictionary<int, Topic>();
        int nextId;

        internal RtdEngine(Application app) { App = app; }
        object Sync => App.Sync;

        internal static string Text(object v) => v == null || v is DBNull ? "" : Convert.ToString(v, CultureInfo.CurrentCulture);

        /// <summary>The arguments of "=RTD(...)", split at ",", spaces and quotes stripped; null for
        /// any other formula. Range.Formula is English syntax whatever the regional settings.</summary>
        static string[] Parse(string f)
        {
            f = f.Trim();
            if (!f.StartsWith("=RTD(", StringComparison.OrdinalIgnoreCase) || !f.EndsWith(")")) return null;
            return f.Substring(5, f.Length - 6).Split(',')
                    .Select(a => a.Trim().Trim('"')).ToArray();
        }

        /// <summary>Binds a cell to the topic of its new formula (unbinding the old one) and
        /// returns the text to show.</summary>
        internal string Bind(Cell cell, string formula)
        {
            string[] args = Parse(formula);
            string key = args == null ? null : string.Join("\u001f", args.Where((s, i) => i != 1));
            Topic old, t;
            lock (Sync)
            {
                old = cell.Topic;
                if (old != null && old.Key == key) return Text(old.Value);
            }
            if (old != null) Unbind(cell, old);
            if (args == null) return formula;
            if (args.Length < 3 || args[0].Length == 0) return "#N/A";
            lock (Sync)
            {
                bool shared = byKey.TryGetValue(key, out t);
                if (!shared) byKey[key] = byId[nextId] = t = new Topic { Id = nextId++, Key = key };
                t.Cells.Add(cell);
                cell.Topic = t;
                if (shared) return Text(t.Value);
            }
            try
            {
                var slot = Start(args[0]);
                lock (Sync) t.Slot = slot;
                Array strings = args.Skip(2).Cast<object>().ToArray();   // a variant array, as from Excel
                bool getNew = true;
                object v = slot.Server.ConnectData(t.Id, ref strings, ref getNew);
                lock (Sync)
                {
                    if (!t.Refreshed) t.Value = v;
                    return Text(t.Value);
                }
            }
            catch (Exception)
            {
                lock (Sync)
                {
                    byKey.Remove(t.Key);
                    byId.Remove(t.Id);
                    foreach (var c in t.Cells) c.Topic = null;
                    t.Cells.Clear();
                }
                return "#N/A";
            }
        }

        /// <summary>DisconnectData when the last cell leaves a topic, then ServerTerminate when that
        /// was the server's last topic, as Excel no longer needs it; a later topic starts a new one.</summary>
        void Unbind(Cell cell, Topic t)
        {
            bool last;
            lock (Sync)
            {
                t.Cells.Remove(cell);
                cell.Topic = null;
                if (t.Cells.Count > 0 || !byId.Remove(t.Id)) return;
                byKey.Remove(t.Key);
                last = !byId.Values.Any(o => o.Slot == t.Slot);
                if (last) foreach (var p in servers.Where(p => p.Value == t.Slot).ToList()) servers.Remove(p.Key);
            }
            if (t.Slot == null || t.Slot.Dead) return;
            try { t.Slot.Server.DisconnectData(t.Id); } catch (Exception) { }
            if (!last) return;
            t.Slot.Dead = true;
            try { t.Slot.Server.ServerTerminate(); } catch (Exception) { }
        }

        /// <summary>One server per ProgId: made with CreateObject, as Excel does through COM, then
        /// ServerStart with its callback object.</summary>
        ServerSlot Start(string progId)
        {
            ServerSlot s;
            lock (Sync) if (servers.TryGetValue(progId, out s)) return s;
            var server = (IRtdServer)Microsoft.VisualBasic.Interaction.CreateObject(progId);
            s = new ServerSlot(this, server);
            lock (Sync) servers[progId] = s;
            if (server.ServerStart(s) > 0) return s;
            lock (Sync) servers.Remove(progId);
            throw new COMException("ServerStart failed for " + progId);
        }

        /// <summary>RefreshData gives a 2 x N array: topic ids over values. Each topic's cells show
        /// the new value, each raising SheetChange.</summary>
        internal void Refresh(ServerSlot slot)
        {
            int count = 0;
            Array values;
            try { values = slot.Server.RefreshData(ref count); }
            catch (Exception) { return; }
            if (values == null || values.Rank != 2) return;
            int b0 = values.GetLowerBound(0), b1 = values.GetLowerBound(1);
            for (int i = 0; i < values.GetLength(1); i++)
            {
                object v = values.GetValue(b0 + 1, b1 + i);
                Topic t;
                List<Cell> cells;
                lock (Sync)
                {
                    if (!byId.TryGetValue(Convert.ToInt32(values.GetValue(b0, b1 + i)), out t) || t.Slot != slot) continue;
                    t.Value = v;
                    t.Refreshed = true;
                    cells = t.Cells.ToList();
                }
                string text = Text(v);
                foreach (var c in cells) c.Sheet.Show(c, t, text);
            }
        }

        /// <summary>Application.Quit: ServerTerminate on every started server.</summary>
        internal void Terminate()
        {
            List<ServerSlot> all;
            lock (Sync)
            {
                all = servers.Values.ToList();
                servers.Clear();
                foreach (var t in byId.Values) foreach (var c in t.Cells) c.Topic = null;
                byKey.Clear();
                byId.Clear();
            }
            foreach (var s in all)
            {
                s.Dead = true;
                try { s.Server.ServerTerminate(); } catch (Exception) { }
            }
        }
    }
}
