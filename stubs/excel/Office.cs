// Stands in for Excel's object model: the Office command bars (Microsoft.Office.Core) that an
// add-in's menu lives in. Controls are found by caption or 1-based index, as in Office; a caption
// that is not there throws ArgumentException, as Office's E_INVALIDARG does through interop.
using System;
using System.Collections;
using System.Collections.Generic;
using Microsoft.Office.Interop.Excel;

namespace Microsoft.Office.Core
{
    public enum MsoControlType { msoControlButton = 1, msoControlPopup = 10 }

    public delegate void _CommandBarButtonEvents_ClickEventHandler(CommandBarButton Ctrl, ref bool CancelDefault);

    internal static class Lookup
    {
        internal static bool Missing(object o) => Util.Missing(o);

        // By name (case and "&" accelerators ignored) or by 1-based position.
        internal static T Find<T>(List<T> items, object index, Func<T, string> name) where T : class
        {
            return Util.Find(items, index is string s ? s.Replace("&", "") : index, t => name(t).Replace("&", ""),
                () => new ArgumentException("Value does not fall within the expected range."));
        }
    }

    /// <summary>Application.CommandBars. Holds "Worksheet Menu Bar" from the start.</summary>
    public class CommandBars : IEnumerable
    {
        readonly List<CommandBar> bars = new List<CommandBar> { new CommandBar("Worksheet Menu Bar") };
        public CommandBar this[object Index] => Lookup.Find(bars, Index, b => b.Name);
        public int Count => bars.Count;
        public IEnumerator GetEnumerator() => bars.GetEnumerator();
    }

    public class CommandBar
    {
        internal CommandBar(string name) { Name = name; }
        public string Name { get; }
        public CommandBarControls Controls { get; } = new CommandBarControls();
    }

    public class CommandBarControls : IEnumerable
    {
        internal readonly List<CommandBarControl> Items = new List<CommandBarControl>();
        public CommandBarControl this[object Index] => Lookup.Find(Items, Index, c => c.Caption);
        public int Count => Items.Count;
        public IEnumerator GetEnumerator() => Items.ToArray().GetEnumerator();

        /// <summary>Type defaults to msoControlButton; Before is the 1-based position to insert at
        /// (the end when omitted). Id, Parameter and Temporary are accepted and ignored: nothing
        /// outlives the session here.</summary>
        public CommandBarControl Add(object Type = null, object Id = null, object Parameter = null,
                                     object Before = null, object Temporary = null)
        {
            var type = Lookup.Missing(Type) ? MsoControlType.msoControlButton : (MsoControlType)Convert.ToInt32(Type);
            CommandBarControl c;
            if (type == MsoControlType.msoControlPopup) c = new CommandBarPopup();
            else if (type == MsoControlType.msoControlButton) c = new CommandBarButton();
            else throw new ArgumentException("Value does not fall within the expected range.");
            c.Owner = this;
            int at = Lookup.Missing(Before) ? Items.Count : Math.Max(0, Math.Min(Items.Count, Convert.ToInt32(Before) - 1));
            Items.Insert(at, c);
            return c;
        }
    }

    public class CommandBarControl
    {
        internal CommandBarControls Owner;
        public string Caption { get; set; } = "";
        public bool Enabled { get; set; } = true;
        public MsoControlType Type => this is CommandBarPopup ? MsoControlType.msoControlPopup : MsoControlType.msoControlButton;

        public void Delete(object Temporary = null)
        {
            Owner?.Items.Remove(this);
            Owner = null;
        }

        /// <summary>The host "clicks" a control with this. A button raises Click unless disabled.</summary>
        public virtual void Execute() { }
    }

    public class CommandBarPopup : CommandBarControl
    {
        public CommandBarControls Controls { get; } = new CommandBarControls();
    }

    public class CommandBarButton : CommandBarControl
    {
        public event _CommandBarButtonEvents_ClickEventHandler Click;

        public override void Execute()
        {
            if (!Enabled) return;
            bool cancel = false;
            Click?.Invoke(this, ref cancel);
        }
    }
}
