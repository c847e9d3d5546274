/*
 * Holds a chart's personalization settings, a custom name plus flags exposed as AutoLoad,
 * AutoSave, EnableRestore and Enabled, and moves chart state between the chart and two stores.
 * SetAsDefault exports the chart as a binary template into an in-memory stream, and RestoreDefault
 * imports that snapshot back once. Save and Load write and read a per-user isolated storage file
 * named by GetStorageName. Each of these dereferences the chart, so it must first be set through
 * the internal constructor or AttachChart. Serialize persists the name and flags, as named
 * booleans in XML and as one packed enum otherwise.
 */
namespace DravoTec.WinForms
{
    using DravoTec.WinForms;
    using DravoTec.WinForms.Internal;
    using System;
    using System.ComponentModel;
    using System.IO;
    using System.IO.IsolatedStorage;

    [TypeConverter(typeof(ExpandableObjectConverter))]
    public class PersonalizeAttributes : IPersistable, IDisposable
    {
        private const char sep1 = 'S';
        private const char sep2 = 'L';
        private Chart chart;
        private string customName;
        private PersonalizeFlags flags;
        private Stream stream;
        private string streamLocation;

        public PersonalizeAttributes()
        {
            this.flags = PersonalizeFlags.a;
        }

        internal PersonalizeAttributes(Chart chart) : this()
        {
            this.chart = chart;
        }

        /// <summary>
        /// The same method both writes and reads: every value goes by ref or is assigned back, so
        /// the persist object decides the direction.
        /// </summary>
        void IPersistable.Serialize(bool serialize, IPersistBase persist)
        {
            persist.Serialize("Name", ref this.customName);
            // XML gets one named boolean per flag, with defaults matching each property's
            // DefaultValue attribute; the binary path stores the whole flag set and the stream
            // location unnamed.
            if ((persist.Flags & PersistFlags.Xml) != PersistFlags.None)
            {
                this.SerializeFlag(persist, "AutoLoad", PersonalizeFlags.c, false);
                this.SerializeFlag(persist, "AutoSave", PersonalizeFlags.d, false);
                this.SerializeFlag(persist, "EnableRestore", PersonalizeFlags.e, true);
                this.SerializeFlag(persist, "Enabled", PersonalizeFlags.g, true);
            }
            else
            {
                this.flags = (PersonalizeFlags)((Enum)persist.Serialize(null, this.flags, PersonalizeFlags.a));
                persist.Serialize(null, ref this.streamLocation);
            }
        }

        public void Dispose()
        {
            if (this.stream != null)
            {
                this.stream.Close();
            }
        }

        /// <summary>
        /// Passes the current bit by ref, so a save writes it and a load lets persist overwrite it
        /// before SetFlag stores the result back.
        /// </summary>
        private void SerializeFlag(IPersistBase persist, string name, PersonalizeFlags flag, bool defaultValue)
        {
            bool val = (this.flags & flag) != PersonalizeFlags.a;
            persist.Serialize(name, ref val, defaultValue);
            this.SetFlag(flag, val);
        }

        internal PersonalizeFlags Flags
        {
            get
            {
                return this.flags;
            }
            set
            {
                this.flags = value;
            }
        }

        /// <summary>
        /// Clearing masks out only the given bit: with c and d set, SetFlag(d, false) leaves c set.
        /// </summary>
        private void SetFlag(PersonalizeFlags flag, bool value)
        {
            if (value)
            {
                this.flags |= flag;
            }
            else
            {
                this.flags = (PersonalizeFlags)(((int)this.flags) & ~((int)flag));
            }
        }

        /// <summary>
        /// Falls back to the chart's UniqueID when no name is set, drops one leading slash and
        /// turns the rest into dots: "/a/b" becomes "a.b.chf".
        /// </summary>
        private string GetStorageName()
        {
            string customName = this.customName;
            if (string.IsNullOrEmpty(customName))
            {
                customName = this.chart.UniqueID;
            }
            if (customName[0] == '/')
            {
                customName = customName.Substring(1);
            }
            customName = customName.Replace("/", ".");
            return (customName + ".chf");
        }

        internal void AttachChart(Chart chart)
        {
            this.chart = chart;
        }

        public override string ToString()
        {
            return "Personalization Attributes";
        }

        [NotifyParentProperty(true), DefaultValue((string)null), SfxDescription("PersonalizeAttributes.Name")]
        public string Name
        {
            get
            {
                return this.customName;
            }
            set
            {
                this.customName = value;
            }
        }

        [DefaultValue(false), NotifyParentProperty(true), SfxDescription("PersonalizeAttributes.AutoLoad")]
        public bool AutoLoad
        {
            get
            {
                return ((this.flags & PersonalizeFlags.c) != PersonalizeFlags.a);
            }
            set
            {
                this.SetFlag(PersonalizeFlags.c, value);
            }
        }

        [DefaultValue(false), NotifyParentProperty(true), SfxDescription("PersonalizeAttributes.AutoSave")]
        public bool AutoSave
        {
            get
            {
                return ((this.flags & PersonalizeFlags.d) != PersonalizeFlags.a);
            }
            set
            {
                this.SetFlag(PersonalizeFlags.d, value);
            }
        }

        [DefaultValue(true), SfxDescription("PersonalizeAttributes.EnableRestore"), NotifyParentProperty(true)]
        public bool EnableRestore
        {
            get
            {
                return ((this.flags & PersonalizeFlags.e) != PersonalizeFlags.a);
            }
            set
            {
                this.SetFlag(PersonalizeFlags.e, value);
            }
        }

        /// <summary>
        /// True only between SetAsDefault and the next RestoreDefault, since RestoreDefault closes
        /// and drops the stream.
        /// </summary>
        [Browsable(false)]
        public bool CanRestore
        {
            get
            {
                return (this.stream != null);
            }
        }

        [SfxDescription("PersonalizeAttributes.Enabled"), DefaultValue(true), NotifyParentProperty(true)]
        public bool Enabled
        {
            get
            {
                return ((this.flags & PersonalizeFlags.g) != PersonalizeFlags.a);
            }
            set
            {
                this.SetFlag(PersonalizeFlags.g, value);
            }
        }

        /// <summary>
        /// Restoring is one-shot: the snapshot is imported, then the stream is closed and cleared,
        /// so a second call does nothing until SetAsDefault runs again.
        /// </summary>
        public void RestoreDefault()
        {
            if (this.CanRestore)
            {
                // The stream was left at its end by the export in SetAsDefault, so it is rewound
                // before reading.
                this.stream.Position = 0L;
                this.chart.Import(FileFormat.BinaryTemplate, this.stream);
                this.chart.ClearStateFlags();
                this.stream.Close();
                this.stream = null;
                this.streamLocation = null;
            }
        }

        /// <summary>
        /// Calling this again reuses the existing stream, rewound so the new export is written from
        /// its start.
        /// </summary>
        public void SetAsDefault()
        {
            if (this.stream != null)
            {
                this.stream.Position = 0L;
            }
            else
            {
                this.stream = new MemoryStream();
            }
            this.chart.Export(FileFormat.BinaryTemplate, this.stream);
            this.chart.ClearStateFlags();
            this.chart.Repaint(RepaintFlags.dpW);
        }

        /// <summary>
        /// Returns false when the user store for the domain cannot be opened or the file cannot be
        /// written.
        /// </summary>
        public bool Save()
        {
            IsolatedStorageFile userStoreForDomain;
            string customName;
            try
            {
                userStoreForDomain = IsolatedStorageFile.GetUserStoreForDomain();
            }
            catch (IsolatedStorageException)
            {
                return false;
            }
            customName = this.GetStorageName();
            try
            {
                // CreateNew below fails when the file already exists, so any earlier copy is
                // deleted first; a failed delete, such as when no file exists yet, is ignored.
                userStoreForDomain.DeleteFile(customName);
            }
            catch (IsolatedStorageException)
            {
            }
            bool success = true;
            try
            {
                IsolatedStorageFileStream writer = new IsolatedStorageFileStream(customName, FileMode.CreateNew, userStoreForDomain);
                this.chart.Export(FileFormat.BinaryTemplate, writer);
                writer.Close();
            }
            catch (IsolatedStorageException)
            {
                success = false;
            }
            // Reached on success and on an IsolatedStorageException alike, so the store is closed
            // on both paths.
            userStoreForDomain.Close();
            return success;
        }

        /// <summary>
        /// Returns false when the store cannot be opened or when no saved file exists for this
        /// name.
        /// </summary>
        public bool Load()
        {
            IsolatedStorageFile userStoreForDomain;
            try
            {
                userStoreForDomain = IsolatedStorageFile.GetUserStoreForDomain();
            }
            catch (IsolatedStorageException)
            {
                return false;
            }
            bool success = true;
            try
            {
                IsolatedStorageFileStream reader = new IsolatedStorageFileStream(this.GetStorageName(), FileMode.Open, userStoreForDomain);
                // The flags are captured before Import and written back after it, so a successful
                // load leaves the personalization flags as they were before the call.
                PersonalizeFlags flags = this.flags;
                this.chart.Import(FileFormat.BinaryTemplate, reader);
                this.flags = flags;
                reader.Close();
            }
            catch (IsolatedStorageException)
            {
                success = false;
            }
            catch (FileNotFoundException)
            {
                success = false;
            }
            userStoreForDomain.Close();
            return success;
        }
    }
}
