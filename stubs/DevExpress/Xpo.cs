// Stand-in for DevExpress Xpo: persistent objects kept in the XML file of an XmlDataSet
// connection string, one table per class, one column per public field and the Oid key.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using DevExpress.Xpo.DB;

namespace DevExpress.Xpo.DB
{
    public enum AutoCreateOption { None, SchemaOnly, DatabaseAndSchema }
}

namespace DevExpress.Xpo
{
    public interface IDataLayer : IDisposable { }

    public static class XpoDefault
    {
        public static IDataLayer DataLayer { get; set; }

        /// <summary>Takes "XpoProvider=XmlDataSet;Data Source=&lt;file&gt;;...".</summary>
        public static IDataLayer GetDataLayer(string connectionString, AutoCreateOption autoCreateOption)
        {
            // Only the Data Source part is read, and the file is kept as an XML DataSet whatever
            // XpoProvider names, whereas XPO chooses its storage provider from that key.
            string file = connectionString.Split(';').Select(part => part.Split(new[] { '=' }, 2))
                .Where(pair => pair.Length == 2 && pair[0].Trim().Equals("Data Source", StringComparison.OrdinalIgnoreCase))
                .Select(pair => pair[1].Trim()).Single();
            return new XmlDataSetLayer(file, autoCreateOption);
        }
    }

    /// <summary>Reads the whole file into a DataSet and writes it back after every save.</summary>
    internal class XmlDataSetLayer : IDataLayer
    {
        private readonly string file;
        private readonly DataSet dataSet = new DataSet("XpoDataSet");

        public XmlDataSetLayer(string file, AutoCreateOption autoCreateOption)
        {
            this.file = file;
            if (File.Exists(file)) dataSet.ReadXml(file, XmlReadMode.ReadSchema);
            else if (autoCreateOption == AutoCreateOption.DatabaseAndSchema) Write();
            else throw new FileNotFoundException("The data file does not exist", file);
        }

        internal static IEnumerable<FieldInfo> Fields(Type type)
        {
            return type.GetFields(BindingFlags.Public | BindingFlags.Instance);
        }

        private DataTable Table(Type type)
        {
            DataTable table = dataSet.Tables[type.Name];
            if (table == null)
            {
                table = dataSet.Tables.Add(type.Name);
                table.Columns.Add("Oid", typeof(int));
            }
            foreach (FieldInfo field in Fields(type))
                if (!table.Columns.Contains(field.Name)) table.Columns.Add(field.Name, field.FieldType);
            return table;
        }

        internal IEnumerable<XPObject> Load(Type type)
        {
            foreach (DataRow row in Table(type).Rows)
            {
                // Loaded objects are built with the parameterless constructor, so
                // AfterConstruction runs for them too and their session is null. XPO calls
                // AfterConstruction only for newly created objects.
                XPObject item = (XPObject)Activator.CreateInstance(type, true);
                item.Oid = (int)row["Oid"];
                foreach (FieldInfo field in Fields(type))
                    field.SetValue(item, row.IsNull(field.Name) ? null : row[field.Name]);
                yield return item;
            }
        }

        internal void Save(XPObject item)
        {
            DataTable table = Table(item.GetType());
            DataRow row = item.Oid > 0 ? table.Select("Oid = " + item.Oid).FirstOrDefault() : null;
            if (row == null)
            {
                if (item.Oid <= 0) item.Oid = table.Rows.Cast<DataRow>().Select(r => (int)r["Oid"]).DefaultIfEmpty(0).Max() + 1;
                row = table.Rows.Add();
                row["Oid"] = item.Oid;
            }
            foreach (FieldInfo field in Fields(item.GetType()))
                row[field.Name] = field.GetValue(item) ?? DBNull.Value;
            Write();
        }

        private void Write()
        {
            dataSet.WriteXml(file, XmlWriteMode.WriteSchema);
        }

        public void Dispose() { }
    }

    public class Session
    {
        public Session() : this(XpoDefault.DataLayer) { }
        public Session(IDataLayer dataLayer) { DataLayer = dataLayer; }

        public IDataLayer DataLayer { get; }
    }

    public class XPObject
    {
        private readonly Session session;

        public XPObject() : this(null) { }

        public XPObject(Session session)
        {
            this.session = session;
            AfterConstruction();
        }

        /// <summary>The key: 0 until the object is first saved.</summary>
        public int Oid { get; internal set; }

        public virtual void AfterConstruction() { }

        /// <summary>Stores a new object under the next Oid, or updates the stored one.</summary>
        public void Save()
        {
            ((XmlDataSetLayer)(session == null ? XpoDefault.DataLayer : session.DataLayer)).Save(this);
        }
    }

    /// <summary>
    /// The stored objects of ObjectType; as a grid's data source it offers their public fields
    /// and Oid as columns.
    /// </summary>
    public class XPCollection : BindingList<object>, ITypedList, IComponent, ISupportInitialize
    {
        public XPCollection() { }

        public XPCollection(IContainer container) { container.Add(this); }

        public Type ObjectType { get; set; }

        public void Load()
        {
            Clear();
            foreach (XPObject item in ((XmlDataSetLayer)XpoDefault.DataLayer).Load(ObjectType)) Add(item);
        }

        public PropertyDescriptorCollection GetItemProperties(PropertyDescriptor[] listAccessors)
        {
            List<PropertyDescriptor> properties = new List<PropertyDescriptor> { TypeDescriptor.GetProperties(ObjectType)["Oid"] };
            properties.AddRange(XmlDataSetLayer.Fields(ObjectType).Select(field => (PropertyDescriptor)new FieldDescriptor(field)));
            return new PropertyDescriptorCollection(properties.ToArray());
        }

        public string GetListName(PropertyDescriptor[] listAccessors) { return ObjectType.Name; }

        public ISite Site { get; set; }
        public event EventHandler Disposed;
        public void Dispose() { if (Disposed != null) Disposed(this, EventArgs.Empty); }
        public void BeginInit() { }
        public void EndInit() { }

        /// <summary>A public field shown as a column.</summary>
        private class FieldDescriptor : PropertyDescriptor
        {
            private readonly FieldInfo field;

            public FieldDescriptor(FieldInfo field) : base(field.Name, null) { this.field = field; }

            public override Type ComponentType { get { return field.DeclaringType; } }
            public override Type PropertyType { get { return field.FieldType; } }
            public override bool IsReadOnly { get { return false; } }
            public override bool CanResetValue(object component) { return false; }
            public override void ResetValue(object component) { }
            public override bool ShouldSerializeValue(object component) { return false; }
            public override object GetValue(object component) { return field.GetValue(component); }
            public override void SetValue(object component, object value) { field.SetValue(component, value); }
        }
    }
}
