// Stand-in for COM/ActiveX hosting (System.Windows.Forms.AxHost), which Mono does not implement.
// It is compiled into each wrapper's own namespace (AxMCDBXLib, or AxMCDBURNERCONLib where the
// project defines AXMCDBURNERCONLIB), so the wrapper binds it before the WinForms one. The
// "ActiveX control" is the class of a referenced assembly whose Guid is the wrapper's CLSID (not a
// [ComImport] class); events reach the wrapper's sink through that object's IConnectionPointContainer.
using System;
using System.ComponentModel;
using System.Reflection;
using System.Runtime.InteropServices.ComTypes;
using System.Windows.Forms;

#if AXMCDBURNERCONLIB
namespace AxMCDBURNERCONLib
#else
namespace AxMCDBXLib
#endif
{
   public abstract class AxHost : Control, ISupportInitialize
   {
      private readonly Guid clsid;
      private object instance;

      // The control is made at once: the forms' handlers call it while InitializeComponent runs.
      protected AxHost(string clsid)
      {
         this.clsid = new Guid(clsid);
         CreateOcx();
      }

      /// <summary>The designer's saved state of the control; kept, not read.</summary>
      [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
      public System.Windows.Forms.AxHost.State OcxState { get; set; }

      public void BeginInit()
      {
      }

      public void EndInit()
      {
      }

      /// <summary>Makes the control's object once, then lets the wrapper attach to it.</summary>
      private void CreateOcx()
      {
         if (instance != null)
            return;
         foreach (AssemblyName name in GetType().Assembly.GetReferencedAssemblies())
         {
            Assembly assembly = Assembly.Load(name);
            if (assembly.GlobalAssemblyCache)
               continue;
            foreach (Type type in assembly.GetTypes())
               if (type.IsClass && !type.IsAbstract && !type.IsImport && type.GUID == clsid)
                  instance = Activator.CreateInstance(type);
         }
         if (instance == null)
            throw new InvalidActiveXStateException(clsid.ToString(), ActiveXInvokeKind.MethodInvoke);
         AttachInterfaces();
         CreateSink();
      }

      protected delegate void AboutBoxDelegate();

      /// <summary>Registers the About verb's handler; the stand-in hosts no verbs, so it is dropped.</summary>
      protected void SetAboutBoxDelegate(AboutBoxDelegate d)
      {
      }

      protected object GetOcx()
      {
         return instance;
      }

      protected virtual void AttachInterfaces()
      {
      }

      protected virtual void CreateSink()
      {
      }

      protected virtual void DetachSink()
      {
      }

      protected override void Dispose(bool disposing)
      {
         if (disposing && instance != null)
         {
            DetachSink();
            (instance as IDisposable)?.Dispose();
            instance = null;
         }
         base.Dispose(disposing);
      }

      [AttributeUsage(AttributeTargets.Class)]
      public sealed class ClsidAttribute : Attribute
      {
         public ClsidAttribute(string clsid)
         {
            Value = clsid;
         }

         public string Value { get; }
      }

      public enum ActiveXInvokeKind
      {
         MethodInvoke,
         PropertyGet,
         PropertySet
      }

      public class InvalidActiveXStateException : Exception
      {
         public InvalidActiveXStateException(string name, ActiveXInvokeKind kind)
            : base("The control is not created: " + kind + " " + name)
         {
         }
      }

      /// <summary>An advised connection of a sink to the control's outgoing interface.</summary>
      public class ConnectionPointCookie
      {
         private readonly IConnectionPoint point;
         private readonly int cookie;

         public ConnectionPointCookie(object source, object sink, Type eventInterface)
         {
            Guid iid = eventInterface.GUID;
            ((IConnectionPointContainer)source).FindConnectionPoint(ref iid, out point);
            point.Advise(sink, out cookie);
         }

         public void Disconnect()
         {
            point.Unadvise(cookie);
         }
      }
   }
}
