#pragma warning disable 1591

namespace AxMCDBURNERCONLib
{
    using System.Runtime.InteropServices;
    using System;
    using System.ComponentModel;
    using System.Diagnostics.CodeAnalysis;
    using System.Windows.Forms;
    
    
    /// <summary>
    /// AxMCDBurner Class Wrapper Class
    /// </summary>
    [SuppressMessage("Microsoft.Interoperability", "CA1409:ComVisibleTypesShouldBeCreatable")]
    [DefaultEvent("OnWriteDone")]
    [AxHost.Clsid("{03f8c5ee-1b04-4bab-a82e-b8cf7bed05ed}")]
    [DesignTimeVisible(true)]
    public class AxMCDBurner : AxHost
    {
        /// <summary>
        /// Typed view of the hosted control. AttachInterfaces is the only code here that assigns
        /// it, and it stays null if the cast there throws. Every property and method checks this
        /// field first, so a null value turns each call into an InvalidActiveXStateException
        /// instead of a call into the control.
        /// </summary>
        private MCDBURNERCONLib._DMCDBurner ocx;
        /// <summary>
        /// Sink object that CreateSink builds with a reference to this wrapper and hands to the
        /// connection point. It is the object the control calls when it raises members of
        /// _DMCDBurnerEvents.
        /// </summary>
        private AxMCDBurnerEventMulticaster eventMulticaster;
        /// <summary>
        /// Connection handle returned when CreateSink advises the sink; DetachSink disconnects
        /// through it. It stays null if CreateSink failed, and DetachSink's call on it then throws
        /// inside its own try block.
        /// </summary>
        private ConnectionPointCookie cookie;
        
        /// <summary>
        /// The class id string is the same one given in the AxHost.Clsid attribute above. AxHost
        /// uses it to create the COM object, so changing it either hosts a different class or makes
        /// creation fail.
        /// </summary>
        public AxMCDBurner() : 
                base("03f8c5ee-1b04-4bab-a82e-b8cf7bed05ed")
        {
            // Registers AboutBox as the delegate AxHost invokes for its about-box command. Because
            // AboutBox checks ocx, using that command before the control is attached throws
            // instead of showing anything.
            SetAboutBoxDelegate(new AboutBoxDelegate(this.AboutBox));
        }
        
        /// <summary>
        /// VolumeId
        /// </summary>
        [DispId(1)]
        [SuppressMessage("Microsoft.Usage", "CA2240:ImplementISerializableCorrectly")]
        [SuppressMessage("Microsoft.Usage", "CA2235:MarkAllNonSerializableFields")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual string VolumeId
        {
            // Each read is a live call into the control with no caching in the wrapper, so two
            // reads in a row can differ if the control changed the value in between.
            get
            {
                // A null ocx means AttachInterfaces has not run yet or its cast failed. The
                // exception carries the property name and PropertyGet, so a stack trace shows
                // which access failed and in which direction.
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("VolumeId", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.VolumeId;
            }
            // The string is passed through unchanged; there is no null, empty or length check
            // here, so any such rule is left to the control. The property is hidden from designer
            // serialization, so a value typed in the designer is not saved and code must set it at
            // run time once the control exists.
            set
            {
                if ((this.ocx == null))
                {
                    // PropertySet marks this as a failed write, so it can be told apart from the
                    // failed read of the same name in the getter.
                    throw new AxHost.InvalidActiveXStateException("VolumeId", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.VolumeId = value;
            }
        }
        
        /// <summary>
        /// Erasable
        /// </summary>
        [DispId(2)]
        [SuppressMessage("Microsoft.Usage", "CA2240:ImplementISerializableCorrectly")]
        [SuppressMessage("Microsoft.Usage", "CA2235:MarkAllNonSerializableFields")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool Erasable
        {
            // Returns the control's flag for DispId 2 as is; the wrapper adds no logic, so true or
            // false is exactly what the control reports.
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Erasable", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Erasable;
            }
            // Forwards the flag without checks beyond ocx. Whether the control accepts, ignores or
            // rejects a write to this value is up to the control.
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Erasable", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Erasable = value;
            }
        }
        
        /// <summary>
        /// Writeable
        /// </summary>
        [DispId(3)]
        [SuppressMessage("Microsoft.Usage", "CA2240:ImplementISerializableCorrectly")]
        [SuppressMessage("Microsoft.Usage", "CA2235:MarkAllNonSerializableFields")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool Writeable
        {
            // Read straight from the control under DispId 3. Nothing links it to Erasable in this
            // class, so each flag has to be queried separately.
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Writeable", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Writeable;
            }
            // The setter exists because the interface exposes one; this code adds no guard, so
            // assigning true or false reaches the control unchanged.
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("Writeable", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.Writeable = value;
            }
        }
        
        /// <summary>
        /// DeviceMaxReadSpeed
        /// </summary>
        [DispId(4)]
        [SuppressMessage("Microsoft.Usage", "CA2240:ImplementISerializableCorrectly")]
        [SuppressMessage("Microsoft.Usage", "CA2235:MarkAllNonSerializableFields")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short DeviceMaxReadSpeed
        {
            // A 16-bit short, so whatever the control reports falls between -32768 and 32767. The
            // wrapper performs no unit conversion or scaling.
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("DeviceMaxReadSpeed", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DeviceMaxReadSpeed;
            }
            // Passes the short through as is. This setter does not compare it with ReadSpeed or
            // any other speed property.
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("DeviceMaxReadSpeed", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DeviceMaxReadSpeed = value;
            }
        }
        
        /// <summary>
        /// DeviceMaxWriteSpeed
        /// </summary>
        [DispId(5)]
        [SuppressMessage("Microsoft.Usage", "CA2240:ImplementISerializableCorrectly")]
        [SuppressMessage("Microsoft.Usage", "CA2235:MarkAllNonSerializableFields")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short DeviceMaxWriteSpeed
        {
            // Same shape as DeviceMaxReadSpeed but under DispId 5. Both values are separate COM
            // calls, so reading both gives two independent answers.
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("DeviceMaxWriteSpeed", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DeviceMaxWriteSpeed;
            }
            // No validation happens here; a negative short such as -1 is sent to the control just
            // like a positive one.
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("DeviceMaxWriteSpeed", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DeviceMaxWriteSpeed = value;
            }
        }
        
        /// <summary>
        /// MaxWriteSpeed
        /// </summary>
        [DispId(6)]
        [SuppressMessage("Microsoft.Usage", "CA2240:ImplementISerializableCorrectly")]
        [SuppressMessage("Microsoft.Usage", "CA2235:MarkAllNonSerializableFields")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short MaxWriteSpeed
        {
            // Read from the control each time, with no relation to DeviceMaxWriteSpeed enforced in
            // this class.
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("MaxWriteSpeed", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.MaxWriteSpeed;
            }
            // No clamping happens here. For example, assigning 100 while DeviceMaxWriteSpeed reads
            // 40 still sends 100 to the control, and any limit is applied, if at all, by the
            // control.
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("MaxWriteSpeed", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.MaxWriteSpeed = value;
            }
        }
        
        /// <summary>
        /// SessionsOnDisc
        /// </summary>
        [DispId(7)]
        [SuppressMessage("Microsoft.Usage", "CA2240:ImplementISerializableCorrectly")]
        [SuppressMessage("Microsoft.Usage", "CA2235:MarkAllNonSerializableFields")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short SessionsOnDisc
        {
            // A short count reported by the control. It is not derived from any other property in
            // this class.
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("SessionsOnDisc", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.SessionsOnDisc;
            }
            // The setter forwards the short like every other setter here. Whether the control
            // honours a write to this count is not decided by the wrapper.
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("SessionsOnDisc", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.SessionsOnDisc = value;
            }
        }
        
        /// <summary>
        /// ImageSize
        /// </summary>
        [DispId(8)]
        [SuppressMessage("Microsoft.Usage", "CA2240:ImplementISerializableCorrectly")]
        [SuppressMessage("Microsoft.Usage", "CA2235:MarkAllNonSerializableFields")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int ImageSize
        {
            // A 32-bit int, so values up to 2147483647 pass through. Anything larger would have to
            // be limited by the control, since the wrapper only returns what the interface hands
            // back.
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("ImageSize", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ImageSize;
            }
            // Forwards the int unchanged; zero and negative values are not rejected here.
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("ImageSize", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.ImageSize = value;
            }
        }
        
        /// <summary>
        /// BlocksWritten
        /// </summary>
        [DispId(9)]
        [SuppressMessage("Microsoft.Usage", "CA2240:ImplementISerializableCorrectly")]
        [SuppressMessage("Microsoft.Usage", "CA2235:MarkAllNonSerializableFields")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int BlocksWritten
        {
            // Each read costs a COM call. A caller that polls this value, for example to update a
            // progress display, makes one call into the control per read.
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("BlocksWritten", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.BlocksWritten;
            }
            // Forwarded like the other int setters, with only the ocx check in front of it.
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("BlocksWritten", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.BlocksWritten = value;
            }
        }
        
        /// <summary>
        /// DiscIs
        /// </summary>
        [DispId(10)]
        [SuppressMessage("Microsoft.Usage", "CA2240:ImplementISerializableCorrectly")]
        [SuppressMessage("Microsoft.Usage", "CA2235:MarkAllNonSerializableFields")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short DiscIs
        {
            // The control's short code for this value. The wrapper attaches no meaning to the
            // individual numbers; callers must interpret them themselves.
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("DiscIs", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DiscIs;
            }
            // The short is written back unchanged. No list of allowed codes is checked in this
            // class.
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("DiscIs", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DiscIs = value;
            }
        }
        
        /// <summary>
        /// FreeBlocksOnDisc
        /// </summary>
        [DispId(11)]
        [SuppressMessage("Microsoft.Usage", "CA2240:ImplementISerializableCorrectly")]
        [SuppressMessage("Microsoft.Usage", "CA2235:MarkAllNonSerializableFields")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int FreeBlocksOnDisc
        {
            // Read independently of TotalBlocksOnDisc. Computing used blocks as TotalBlocksOnDisc
            // minus FreeBlocksOnDisc therefore takes two separate calls, and nothing here keeps
            // the two values consistent between them.
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("FreeBlocksOnDisc", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.FreeBlocksOnDisc;
            }
            // Only ocx is checked before the write. The int reaches the control as given.
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("FreeBlocksOnDisc", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.FreeBlocksOnDisc = value;
            }
        }
        
        /// <summary>
        /// TotalBlocksOnDisc
        /// </summary>
        [DispId(12)]
        [SuppressMessage("Microsoft.Usage", "CA2240:ImplementISerializableCorrectly")]
        [SuppressMessage("Microsoft.Usage", "CA2235:MarkAllNonSerializableFields")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int TotalBlocksOnDisc
        {
            // A 32-bit int read live from the control under DispId 12.
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("TotalBlocksOnDisc", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.TotalBlocksOnDisc;
            }
            // Forwarded unchanged. The wrapper does not check it against FreeBlocksOnDisc, so a
            // total smaller than the free count is passed on as is.
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("TotalBlocksOnDisc", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.TotalBlocksOnDisc = value;
            }
        }
        
        /// <summary>
        /// CacheSize
        /// </summary>
        [DispId(13)]
        [SuppressMessage("Microsoft.Usage", "CA2240:ImplementISerializableCorrectly")]
        [SuppressMessage("Microsoft.Usage", "CA2235:MarkAllNonSerializableFields")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int CacheSize
        {
            // An int taken directly from the control. It is kept separate from DeviceBufferSize,
            // which is its own DispId and its own call.
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("CacheSize", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CacheSize;
            }
            // No range check; any int, including zero, goes to the control.
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("CacheSize", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.CacheSize = value;
            }
        }
        
        /// <summary>
        /// CachePosition
        /// </summary>
        [DispId(14)]
        [SuppressMessage("Microsoft.Usage", "CA2240:ImplementISerializableCorrectly")]
        [SuppressMessage("Microsoft.Usage", "CA2235:MarkAllNonSerializableFields")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int CachePosition
        {
            // Read under DispId 14, with no relation to CacheSize enforced here. A position larger
            // than the size is returned as the control gives it.
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("CachePosition", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CachePosition;
            }
            // The write path mirrors the other int setters: the ocx guard, then a direct
            // assignment.
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("CachePosition", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.CachePosition = value;
            }
        }
        
        /// <summary>
        /// ReadSpeed
        /// </summary>
        [DispId(15)]
        [SuppressMessage("Microsoft.Usage", "CA2240:ImplementISerializableCorrectly")]
        [SuppressMessage("Microsoft.Usage", "CA2235:MarkAllNonSerializableFields")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short ReadSpeed
        {
            // A short from the control, kept separate from DeviceMaxReadSpeed; the wrapper does
            // not cap one by the other.
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("ReadSpeed", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ReadSpeed;
            }
            // Forwards the short unchanged. This code does not compare it with any maximum.
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("ReadSpeed", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.ReadSpeed = value;
            }
        }
        
        /// <summary>
        /// WriteSpeed
        /// </summary>
        [DispId(16)]
        [SuppressMessage("Microsoft.Usage", "CA2240:ImplementISerializableCorrectly")]
        [SuppressMessage("Microsoft.Usage", "CA2235:MarkAllNonSerializableFields")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short WriteSpeed
        {
            // Read live under DispId 16, independent of MaxWriteSpeed and DeviceMaxWriteSpeed.
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("WriteSpeed", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.WriteSpeed;
            }
            // Passes the value through without clamping. Limits, if there are any, come from the
            // control.
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("WriteSpeed", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.WriteSpeed = value;
            }
        }
        
        /// <summary>
        /// TestWrite
        /// </summary>
        [DispId(17)]
        [SuppressMessage("Microsoft.Usage", "CA2240:ImplementISerializableCorrectly")]
        [SuppressMessage("Microsoft.Usage", "CA2235:MarkAllNonSerializableFields")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool TestWrite
        {
            // A boolean option read from the control under DispId 17, with no default kept in the
            // wrapper.
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("TestWrite", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.TestWrite;
            }
            // Forwards true or false. Because designer serialization is hidden, the option must be
            // set in code after creation for it to take effect at run time.
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("TestWrite", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.TestWrite = value;
            }
        }
        
        /// <summary>
        /// BurnProof
        /// </summary>
        [DispId(18)]
        [SuppressMessage("Microsoft.Usage", "CA2240:ImplementISerializableCorrectly")]
        [SuppressMessage("Microsoft.Usage", "CA2235:MarkAllNonSerializableFields")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool BurnProof
        {
            // Returns the control's flag as is under DispId 18.
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("BurnProof", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.BurnProof;
            }
            // Forwarded unchanged after the ocx check.
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("BurnProof", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.BurnProof = value;
            }
        }
        
        /// <summary>
        /// PerformOPC
        /// </summary>
        [DispId(19)]
        [SuppressMessage("Microsoft.Usage", "CA2240:ImplementISerializableCorrectly")]
        [SuppressMessage("Microsoft.Usage", "CA2235:MarkAllNonSerializableFields")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool PerformOPC
        {
            // Read straight from the control; the wrapper keeps no copy of it.
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("PerformOPC", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.PerformOPC;
            }
            // Writes the flag through without validation.
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("PerformOPC", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.PerformOPC = value;
            }
        }
        
        /// <summary>
        /// DeviceBufferSize
        /// </summary>
        [DispId(20)]
        [SuppressMessage("Microsoft.Usage", "CA2240:ImplementISerializableCorrectly")]
        [SuppressMessage("Microsoft.Usage", "CA2235:MarkAllNonSerializableFields")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int DeviceBufferSize
        {
            // An int read under DispId 20. This class does not relate it to DeviceBufferPosition.
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("DeviceBufferSize", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DeviceBufferSize;
            }
            // Forwarded like the other int setters.
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("DeviceBufferSize", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DeviceBufferSize = value;
            }
        }
        
        /// <summary>
        /// DeviceBufferPosition
        /// </summary>
        [DispId(21)]
        [SuppressMessage("Microsoft.Usage", "CA2240:ImplementISerializableCorrectly")]
        [SuppressMessage("Microsoft.Usage", "CA2235:MarkAllNonSerializableFields")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int DeviceBufferPosition
        {
            // Read live, so a value read just before DeviceBufferSize may already be stale by the
            // time the size is read.
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("DeviceBufferPosition", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DeviceBufferPosition;
            }
            // The int reaches the control with only the ocx check in front of it.
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("DeviceBufferPosition", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DeviceBufferPosition = value;
            }
        }
        
        /// <summary>
        /// FinalizeDisc
        /// </summary>
        [DispId(22)]
        [SuppressMessage("Microsoft.Usage", "CA2240:ImplementISerializableCorrectly")]
        [SuppressMessage("Microsoft.Usage", "CA2235:MarkAllNonSerializableFields")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool FinalizeDisc
        {
            // A flag the control exposes under DispId 22. The wrapper neither sets nor reads it on
            // its own during any method.
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("FinalizeDisc", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.FinalizeDisc;
            }
            // Assigns through unchanged, and no method in this class looks at it before forwarding
            // a call.
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("FinalizeDisc", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.FinalizeDisc = value;
            }
        }
        
        /// <summary>
        /// DeviceCount
        /// </summary>
        [DispId(23)]
        [SuppressMessage("Microsoft.Usage", "CA2240:ImplementISerializableCorrectly")]
        [SuppressMessage("Microsoft.Usage", "CA2235:MarkAllNonSerializableFields")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual short DeviceCount
        {
            // A short count from the control. SelectDevice and get_DeviceName take a short id, but
            // neither is checked against this count here.
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("DeviceCount", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DeviceCount;
            }
            // The setter forwards like the others. Whether writing a count means anything is up to
            // the control.
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("DeviceCount", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DeviceCount = value;
            }
        }
        
        /// <summary>
        /// JolietFileSystem
        /// </summary>
        [DispId(24)]
        [SuppressMessage("Microsoft.Usage", "CA2240:ImplementISerializableCorrectly")]
        [SuppressMessage("Microsoft.Usage", "CA2235:MarkAllNonSerializableFields")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool JolietFileSystem
        {
            // A boolean option read directly from the control under DispId 24.
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("JolietFileSystem", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.JolietFileSystem;
            }
            // Forwards the flag unchanged, with no interaction with any insert method in this
            // class.
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("JolietFileSystem", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.JolietFileSystem = value;
            }
        }
        
        /// <summary>
        /// BootImage
        /// </summary>
        [DispId(25)]
        [SuppressMessage("Microsoft.Usage", "CA2240:ImplementISerializableCorrectly")]
        [SuppressMessage("Microsoft.Usage", "CA2235:MarkAllNonSerializableFields")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual string BootImage
        {
            // A string read from the control each time.
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("BootImage", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.BootImage;
            }
            // The string is passed through without null or path checks. An empty or missing path
            // is handed to the control as is.
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("BootImage", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.BootImage = value;
            }
        }
        
        /// <summary>
        /// PostGap
        /// </summary>
        [DispId(26)]
        [SuppressMessage("Microsoft.Usage", "CA2240:ImplementISerializableCorrectly")]
        [SuppressMessage("Microsoft.Usage", "CA2235:MarkAllNonSerializableFields")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool PostGap
        {
            // A flag read from the control under DispId 26.
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("PostGap", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.PostGap;
            }
            // Forwarded unchanged.
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("PostGap", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.PostGap = value;
            }
        }
        
        /// <summary>
        /// ErrorNumber
        /// </summary>
        [DispId(27)]
        [SuppressMessage("Microsoft.Usage", "CA2240:ImplementISerializableCorrectly")]
        [SuppressMessage("Microsoft.Usage", "CA2235:MarkAllNonSerializableFields")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int ErrorNumber
        {
            // The control's int error value. It is read fresh, so the value reflects the control's
            // state at the moment of reading, not necessarily the call that just returned false.
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("ErrorNumber", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ErrorNumber;
            }
            // The setter writes the int back into the control, and nothing here resets it between
            // calls.
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("ErrorNumber", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.ErrorNumber = value;
            }
        }
        
        /// <summary>
        /// ErrorString
        /// </summary>
        [DispId(28)]
        [SuppressMessage("Microsoft.Usage", "CA2240:ImplementISerializableCorrectly")]
        [SuppressMessage("Microsoft.Usage", "CA2235:MarkAllNonSerializableFields")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual string ErrorString
        {
            // A string from the control under DispId 28. It is a separate property from
            // GetErrorStringW, and the wrapper does not tie the two together.
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("ErrorString", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ErrorString;
            }
            // Assigned through unchanged.
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("ErrorString", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.ErrorString = value;
            }
        }
        
        /// <summary>
        /// State
        /// </summary>
        [DispId(29)]
        [SuppressMessage("Microsoft.Usage", "CA2240:ImplementISerializableCorrectly")]
        [SuppressMessage("Microsoft.Usage", "CA2235:MarkAllNonSerializableFields")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int CtlState
        {
            // Exposed under the name CtlState, but it reads and writes the control's State member;
            // the exception texts use the wrapper name, CtlState.
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("CtlState", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // Note the name difference: the wrapper property is CtlState while the interface
                // member is State. Renaming one side alone breaks the pairing.
                return this.ocx.State;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("CtlState", AxHost.ActiveXInvokeKind.PropertySet);
                }
                // The int is stored into the control's State member with no check of allowed
                // values.
                this.ocx.State = value;
            }
        }
        
        /// <summary>
        /// ReplaceFile
        /// </summary>
        [DispId(30)]
        [SuppressMessage("Microsoft.Usage", "CA2240:ImplementISerializableCorrectly")]
        [SuppressMessage("Microsoft.Usage", "CA2235:MarkAllNonSerializableFields")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool ReplaceFile
        {
            // A flag read from the control under DispId 30.
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("ReplaceFile", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ReplaceFile;
            }
            // Forwarded unchanged after the ocx check.
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("ReplaceFile", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.ReplaceFile = value;
            }
        }
        
        /// <summary>
        /// MCDBVersion
        /// </summary>
        [DispId(31)]
        [SuppressMessage("Microsoft.Usage", "CA2240:ImplementISerializableCorrectly")]
        [SuppressMessage("Microsoft.Usage", "CA2235:MarkAllNonSerializableFields")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual string MCDBVersion
        {
            // A string the control returns. The wrapper keeps no copy and adds no formatting.
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("MCDBVersion", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.MCDBVersion;
            }
            // Even this value has a setter that forwards to the control. Whether the control
            // accepts it is decided there.
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("MCDBVersion", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.MCDBVersion = value;
            }
        }
        
        /// <summary>
        /// AuthorizationName
        /// </summary>
        [DispId(32)]
        [SuppressMessage("Microsoft.Usage", "CA2240:ImplementISerializableCorrectly")]
        [SuppressMessage("Microsoft.Usage", "CA2235:MarkAllNonSerializableFields")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual string AuthorizationName
        {
            // A string read from the control under DispId 32.
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("AuthorizationName", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AuthorizationName;
            }
            // Passed through without checks; null or empty strings reach the control as given.
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("AuthorizationName", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AuthorizationName = value;
            }
        }
        
        /// <summary>
        /// AuthorizationKey
        /// </summary>
        [DispId(33)]
        [SuppressMessage("Microsoft.Usage", "CA2240:ImplementISerializableCorrectly")]
        [SuppressMessage("Microsoft.Usage", "CA2235:MarkAllNonSerializableFields")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual string AuthorizationKey
        {
            // Read from the control under DispId 33 and returned as is.
            get
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("AuthorizationKey", AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.AuthorizationKey;
            }
            // Forwarded unchanged. The wrapper does not store the string anywhere else.
            set
            {
                if ((this.ocx == null))
                {
                    throw new AxHost.InvalidActiveXStateException("AuthorizationKey", AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.AuthorizationKey = value;
            }
        }
        
        /// <summary>
        /// OnEraseDone
        /// </summary>
        public event _DMCDBurnerEvents_OnEraseDoneEventHandler OnEraseDone;
        
        /// <summary>
        /// OnWriteDone
        /// </summary>
        public event _DMCDBurnerEvents_OnWriteDoneEventHandler OnWriteDone;
        
        /// <summary>
        /// AboutBox
        /// </summary>
        public virtual void AboutBox()
        {
            // Also reached through the delegate registered in the constructor, so both entry
            // points share this null check.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("AboutBox", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.AboutBox();
        }
        
        /// <summary>
        /// GetErrorStringW
        /// </summary>
        public virtual string GetErrorStringW()
        {
            // Returns the string the control produces. This call is separate from the ErrorString
            // property and from ErrorNumber, each of which is its own call.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("GetErrorStringW", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetErrorStringW();
        }
        
        /// <summary>
        /// ImportSessionW
        /// </summary>
        public virtual int ImportSessionW(short sessionNo, ref string destinationDirectory)
        {
            // destinationDirectory is passed by reference, so the interface can write a new value
            // back into the caller's variable. Callers must pass an assignable variable, not a
            // literal, and should not assume the value is unchanged afterwards. The int result is
            // returned without interpretation.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("ImportSessionW", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.ImportSessionW(sessionNo, ref destinationDirectory);
        }
        
        /// <summary>
        /// GetVolumeIDW
        /// </summary>
        public virtual string GetVolumeIDW()
        {
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("GetVolumeIDW", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.GetVolumeIDW();
        }
        
        /// <summary>
        /// InsertFileWithNameW
        /// </summary>
        public virtual bool InsertFileWithNameW(ref string destPath, ref string fileName, ref string longNameOnDisc, ref string shortNameOnDisc)
        {
            // All four strings go by reference, so any of the caller's variables may be updated by
            // the control. The bool is the control's own result; this code does not retry or
            // inspect ErrorNumber when it is false.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("InsertFileWithNameW", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.InsertFileWithNameW(ref destPath, ref fileName, ref longNameOnDisc, ref shortNameOnDisc);
        }
        
        /// <summary>
        /// InsertFileW
        /// </summary>
        public virtual bool InsertFileW(ref string destPath, ref string fileName)
        {
            // A reference-parameter counterpart of InsertFile. Both strings can come back changed,
            // unlike the by-value InsertFile.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("InsertFileW", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.InsertFileW(ref destPath, ref fileName);
        }
        
        /// <summary>
        /// CreateDirW
        /// </summary>
        public virtual bool CreateDirW(ref string destPath, ref string dirName)
        {
            // Both names are passed by reference. A false result is returned as is, and any
            // details must be read separately, for example through ErrorNumber.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("CreateDirW", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.CreateDirW(ref destPath, ref dirName);
        }
        
        /// <summary>
        /// SetVolumeIDW
        /// </summary>
        public virtual void SetVolumeIDW(ref string volumeId)
        {
            // Returns nothing, so failure can show only as an exception from the COM call. Nothing
            // in this class syncs it with the VolumeId property or GetVolumeIDW.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SetVolumeIDW", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SetVolumeIDW(ref volumeId);
        }
        
        /// <summary>
        /// InsertDirW
        /// </summary>
        public virtual bool InsertDirW(ref string destPath, ref string filePath, ref string fileSpecs, bool recursive, bool savePath)
        {
            // The three strings go by reference, while recursive and savePath go by value and
            // cannot be changed by the callee.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("InsertDirW", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.InsertDirW(ref destPath, ref filePath, ref fileSpecs, recursive, savePath);
        }
        
        /// <summary>
        /// InsertFileWithName
        /// </summary>
        public virtual bool InsertFileWithName(string destPath, string fileName, string longNameOnDisc, string shortNameOnDisc)
        {
            // By-value version of InsertFileWithNameW: the caller's string variables are never
            // changed by this call.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("InsertFileWithName", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.InsertFileWithName(destPath, fileName, longNameOnDisc, shortNameOnDisc);
        }
        
        /// <summary>
        /// InsertFile
        /// </summary>
        public virtual bool InsertFile(string dest_path, string file_name)
        {
            // Parameter names keep the underscore style of the interface. The call forwards both
            // strings and returns the control's bool.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("InsertFile", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.InsertFile(dest_path, file_name);
        }
        
        /// <summary>
        /// InsertDir
        /// </summary>
        public virtual bool InsertDir(string dest_path, string file_path, string file_specs, bool recursive, bool savePath)
        {
            // Same arguments as InsertDirW but all by value, so the caller's variables stay as
            // they were.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("InsertDir", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.InsertDir(dest_path, file_path, file_specs, recursive, savePath);
        }
        
        /// <summary>
        /// CreateDir
        /// </summary>
        public virtual bool CreateDir(string dest_path, string dir_name)
        {
            // By-value counterpart of CreateDirW; the bool result comes straight from the control.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("CreateDir", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.CreateDir(dest_path, dir_name);
        }
        
        /// <summary>
        /// AbortBurn
        /// </summary>
        public virtual void AbortBurn()
        {
            // Returns nothing. If the control is idle or the call has no effect, the only signal
            // would be an exception from the COM call.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("AbortBurn", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.AbortBurn();
        }
        
        /// <summary>
        /// BuildISOImage
        /// </summary>
        public virtual bool BuildISOImage(string iSOFileName)
        {
            // Hands the file name to the control unchanged, with no path validation here; true or
            // false is the control's own answer.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("BuildISOImage", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.BuildISOImage(iSOFileName);
        }
        
        /// <summary>
        /// BurnISOImage
        /// </summary>
        public virtual bool BurnISOImage(string fileName)
        {
            // Forwards the file name. This method does not check that the file exists or that it
            // was produced by BuildISOImage.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("BurnISOImage", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.BurnISOImage(fileName);
        }
        
        /// <summary>
        /// Burn
        /// </summary>
        public virtual bool Burn()
        {
            // The bool is the control's immediate return value. Any later notification can only
            // arrive through the events wired in CreateSink, and those stay silent if that wiring
            // failed.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("Burn", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.Burn();
        }
        
        /// <summary>
        /// Prepare
        /// </summary>
        public virtual int Prepare()
        {
            // Returns the control's int result without interpretation. No other method here
            // requires it to be called first, so any ordering rule belongs to the control.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("Prepare", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.Prepare();
        }
        
        /// <summary>
        /// ImportSession
        /// </summary>
        public virtual int ImportSession(short sessionNo, string dest_dir)
        {
            // By-value counterpart of ImportSessionW. sessionNo is a short and is not checked
            // against SessionsOnDisc here.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("ImportSession", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.ImportSession(sessionNo, dest_dir);
        }
        
        /// <summary>
        /// EraseDisc
        /// </summary>
        public virtual bool EraseDisc(bool quick)
        {
            // quick is passed as is. As with Burn, completion, if reported later, comes only
            // through the event path set up in CreateSink.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("EraseDisc", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.EraseDisc(quick);
        }
        
        /// <summary>
        /// DeviceIsBurner
        /// </summary>
        public virtual bool DeviceIsBurner()
        {
            // Returns the control's answer for whatever device it currently has selected; the
            // wrapper tracks no selection of its own.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("DeviceIsBurner", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.DeviceIsBurner();
        }
        
        /// <summary>
        /// TestUnitReady
        /// </summary>
        public virtual bool TestUnitReady()
        {
            // Each call queries the control again; the wrapper keeps no cached ready state.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("TestUnitReady", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.TestUnitReady();
        }
        
        /// <summary>
        /// EjectMedium
        /// </summary>
        public virtual bool EjectMedium()
        {
            // The bool result is the control's own. Nothing here checks LockMedium or UnlockMedium
            // first.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("EjectMedium", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.EjectMedium();
        }
        
        /// <summary>
        /// LoadMedium
        /// </summary>
        public virtual bool LoadMedium()
        {
            // Forwarded with no precondition checked beyond ocx.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("LoadMedium", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.LoadMedium();
        }
        
        /// <summary>
        /// UnlockMedium
        /// </summary>
        public virtual bool UnlockMedium()
        {
            // Forwarded directly. Pairing it with LockMedium is left to callers, since the wrapper
            // keeps no lock count.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("UnlockMedium", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.UnlockMedium();
        }
        
        /// <summary>
        /// LockMedium
        /// </summary>
        public virtual bool LockMedium()
        {
            // Calling it twice sends two calls to the control. The wrapper does not remember an
            // earlier lock.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("LockMedium", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.LockMedium();
        }
        
        /// <summary>
        /// DeviceCan
        /// </summary>
        public virtual bool DeviceCan(short cID)
        {
            // cID is forwarded without a range check, so any short value reaches the control.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("DeviceCan", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.DeviceCan(cID);
        }
        
        /// <summary>
        /// SelectDevice
        /// </summary>
        public virtual bool SelectDevice(short id)
        {
            // id is not checked against DeviceCount. For example, SelectDevice(5) with DeviceCount
            // at 2 is still sent to the control, which decides the result.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("SelectDevice", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SelectDevice(id);
        }
        
        /// <summary>
        /// get_DeviceName
        /// </summary>
        public virtual string get_DeviceName(short id)
        {
            // Exposed as a method because it takes an argument; it forwards to the interface's
            // get_DeviceName with the same unchecked short id.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("get_DeviceName", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.get_DeviceName(id);
        }
        
        /// <summary>
        /// ClearAll
        /// </summary>
        public virtual void ClearAll()
        {
            // Returns nothing. Whatever state the control resets is reset inside the control,
            // since this class holds no file list of its own.
            if ((this.ocx == null))
            {
                throw new AxHost.InvalidActiveXStateException("ClearAll", AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.ClearAll();
        }
        
        /// <summary>
        /// AxHost calls this to connect events. It reads this.ocx, so it depends on
        /// AttachInterfaces having run first. Any exception, including one from the connection
        /// point when the control does not offer _DMCDBurnerEvents, is swallowed; then no error
        /// surfaces, cookie stays null and neither public event is ever raised.
        /// </summary>
        protected override void CreateSink()
        {
            try
            {
                // The sink must exist before the cookie, because the cookie's constructor advises
                // this object on the control.
                this.eventMulticaster = new AxMCDBurnerEventMulticaster(this);
                // ConnectionPointCookie finds the control's connection point for _DMCDBurnerEvents
                // and advises the sink. The returned object is what DetachSink later disconnects.
                this.cookie = new ConnectionPointCookie(this.ocx, this.eventMulticaster, typeof(MCDBURNERCONLib._DMCDBurnerEvents));
            }
            catch (System.Exception)
            {
            }
        }
        
        /// <summary>
        /// AxHost calls this when the event connection is torn down. Every exception is swallowed,
        /// so a null cookie left by a failed CreateSink yields a NullReferenceException that is
        /// caught here.
        /// </summary>
        protected override void DetachSink()
        {
            try
            {
                this.cookie.Disconnect();
            }
            catch (System.Exception)
            {
            }
        }
        
        /// <summary>
        /// AxHost calls this once the underlying control exists. GetOcx returns that object, and
        /// the cast gives the typed interface all members use. If the cast throws, the exception is
        /// swallowed and ocx stays null, so every later member call reports
        /// InvalidActiveXStateException.
        /// </summary>
        protected override void AttachInterfaces()
        {
            try
            {
                this.ocx = ((MCDBURNERCONLib._DMCDBurner)(this.GetOcx()));
            }
            catch (System.Exception)
            {
            }
        }
        
        /// <summary>
        /// Internal, so only code in this assembly can raise OnEraseDone through it. The null test
        /// is needed because an event with no subscribers is null, and invoking it then would throw
        /// NullReferenceException. Handlers run synchronously on the calling thread in subscription
        /// order; if one throws, later ones do not run and the exception reaches this method's
        /// caller.
        /// </summary>
        internal void RaiseOnOnEraseDone(object sender, _DMCDBurnerEvents_OnEraseDoneEvent e)
        {
            if ((this.OnEraseDone != null))
            {
                this.OnEraseDone(sender, e);
            }
        }
        
        /// <summary>
        /// Works like RaiseOnOnEraseDone but for OnWriteDone, the class's default event, so
        /// double-clicking the control in the designer creates a handler that this method invokes.
        /// The sender and event object are passed through untouched.
        /// </summary>
        internal void RaiseOnOnWriteDone(object sender, _DMCDBurnerEvents_OnWriteDoneEvent e)
        {
            if ((this.OnWriteDone != null))
            {
                this.OnWriteDone(sender, e);
            }
        }
    }
}

#pragma warning restore 1591
