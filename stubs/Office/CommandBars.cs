// Stand-in for the Office host's command bars (Microsoft.Office.Core): Office is the host, so
// these are plain objects that hold the bars, menus and buttons an add-in adds; a host (the
// add-in's example or a test) clicks a button with Execute.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace Microsoft.Office.Core
{
   /// <summary>
   /// Only numbers are taken as the index here. A caption given as the index makes Convert.ToInt32
   /// throw, unlike Office, where Item also finds a control by its caption.
   /// </summary>
   public enum MsoControlType
   {
      msoControlButton = 1,
      msoControlPopup = 10
   }

   public enum MsoButtonStyle
   {
      msoButtonIconAndCaption = 3
   }

   public class CommandBarControl
   {
      internal CommandBarControls Parent;

      public int Id { get; set; }
      public string Caption { get; set; } = "";
      public string Tag { get; set; } = "";
      public string TooltipText { get; set; } = "";
      public string OnAction { get; set; } = "";
      public bool Visible { get; set; }

      public void Delete()
      {
         Parent.Remove(this);
      }
   }

   public delegate void _CommandBarButtonEvents_ClickEventHandler(CommandBarButton Ctrl, ref bool CancelDefault);

   public class CommandBarButton : CommandBarControl
   {
      public event _CommandBarButtonEvents_ClickEventHandler Click;

      public MsoButtonStyle Style { get; set; }
      public int FaceId { get; set; }
      public Image Face { get; private set; }

      /// <summary>Takes the button's face from the image on the clipboard.</summary>
      public void PasteFace()
      {
         Face = Clipboard.GetImage();
      }

      /// <summary>What the host does when the user clicks the button.</summary>
      public void Execute()
      {
         bool cancelDefault = false;
         Click?.Invoke(this, ref cancelDefault);
      }
   }

   public class CommandBarPopup : CommandBarControl
   {
      public CommandBar CommandBar { get; } = new CommandBar("");

      public CommandBarControls Controls { get { return CommandBar.Controls; } }
   }

   public class CommandBarControls : IEnumerable
   {
      private readonly List<CommandBarControl> controls = new List<CommandBarControl>();

      public int Count { get { return controls.Count; } }

      /// <summary>The controls are numbered from 1.</summary>
      public CommandBarControl this[object index]
      {
         get { return controls[Convert.ToInt32(index) - 1]; }
      }

      /// <summary>
      /// Id, Parameter and Temporary are ignored here, so every control is a blank button or popup.
      /// In Office, an Id other than 1 adds the built-in control with that number.
      /// </summary>
      public CommandBarControl Add(object Type = null, object Id = null, object Parameter = null, object Before = null, object Temporary = null)
      {
         CommandBarControl control = Type is MsoControlType type && type == MsoControlType.msoControlPopup
            ? new CommandBarPopup()
            : (CommandBarControl)new CommandBarButton();
         control.Parent = this;
         int before = Before is int position ? Math.Min(Math.Max(position - 1, 0), controls.Count) : controls.Count;
         controls.Insert(before, control);
         return control;
      }

      internal void Remove(CommandBarControl control)
      {
         controls.Remove(control);
      }

      internal IEnumerable<CommandBarControl> All()
      {
         return controls.SelectMany(c => new[] { c }.Concat(c is CommandBarPopup popup ? popup.Controls.All() : Enumerable.Empty<CommandBarControl>()));
      }

      public IEnumerator GetEnumerator()
      {
         return controls.GetEnumerator();
      }
   }

   public class CommandBar
   {
      public CommandBar(string name)
      {
         Name = name;
      }

      public string Name { get; set; }
      public bool Visible { get; set; } = true;
      public CommandBarControls Controls { get; } = new CommandBarControls();
   }

   public class CommandBars : IEnumerable
   {
      private readonly List<CommandBar> bars;

      public CommandBars(params string[] names)
      {
         bars = names.Select(n => new CommandBar(n)).ToList();
      }

      public CommandBar this[object index]
      {
         get { return index is string name ? bars.First(b => b.Name == name) : bars[Convert.ToInt32(index) - 1]; }
      }

      public CommandBarControl FindControl(object Type = null, object Id = null, object Tag = null, object Visible = null)
      {
         // Type and Visible are ignored here, and the first control in any bar or popup that
         // matches Id or Tag is returned. In Office, Type also narrows the search.
         return bars.SelectMany(b => b.Controls.All()).FirstOrDefault(c => (Id is int id && c.Id == id) || (Tag is string tag && c.Tag == tag));
      }

      public IEnumerator GetEnumerator()
      {
         return bars.GetEnumerator();
      }
   }
}
