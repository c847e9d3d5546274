/*
 * Exposes a forward-only IDataReader through IDataProvider. Column descriptors are built from the
 * reader's schema table, and Current hands back the reader itself. Each descriptor reads its value
 * from that reader by ordinal, so the values follow whatever row the last MoveNext, which calls
 * Read, moved to. Position and Count report -1 because a reader has no known position or row
 * count, and DataChanged is never raised.
 */
using System;
using System.Data;
using System.ComponentModel;
using DravoTec.WinForms.Internal;
namespace DravoTec.WinForms.DataProviders {
    public sealed class DataReaderProvider : IDataProvider {
        private IDataReader dataReader;
        private int rowIndex;
        public DataReaderProvider() {
            this.rowIndex = -1;
        }
        public DataReaderProvider(IDataReader dataReader) {
            this.dataReader = dataReader;
        }
        public IDataReader DataReader {
            get {
                return this.dataReader;
            }
            set {
                this.dataReader = value;
            }
        }
        object IDataProvider.Current {
            get {
                return this.dataReader;
            }
        }
        PropertyDescriptorCollection IDataProvider.GetItemProperties() {
            // One descriptor per schema row, in schema order, so the ordinal matches the
            // reader's column ordinal.
            int ordinal = 0;
            // DataReader must be set before this is called. ColumnName and DataType are the
            // standard schema-table columns for the field name and its .NET type.
            System.Data.DataTable schema = this.dataReader.GetSchemaTable();
            PropertyDescriptor[] descriptors = new PropertyDescriptor[schema.Rows.Count];
            foreach (DataRow row in schema.Rows) {
                descriptors[ordinal] = new DataReaderColumnDescriptor((string)row["ColumnName"], ordinal, (Type)row["DataType"]);
                ordinal++;
            }
            return new PropertyDescriptorCollection(descriptors);
        }
        int IDataProvider.Position {
            get {
                // -1 means the reader cannot report or change its position, so the setter ignores
                // any value.
                return -1;
            }
            set {
            }
        }
        int IDataProvider.Count {
            get {
                return -1;
            }
        }
        bool IDataProvider.MoveNext() {
            this.rowIndex++;
            // Read returns false once the rows run out, and that ends iteration.
            return this.dataReader.Read();
        }
        DataProviderFlags IDataProvider.Flags {
            get {
                return DataProviderFlags.ColumnNames;
            }
        }
        event DataChangedEventHandler IDataProvider.DataChanged {
            add {
            }
            remove {
            }
        }
    }
    internal sealed class DataReaderColumnDescriptor : TypedDescriptor {
        private int ordinal;
        public DataReaderColumnDescriptor(string name, int ordinal, Type type) : base(name, type) {
            this.ordinal = ordinal;
        }
        /// <summary>
        /// The component is the reader returned by Current. Database nulls come back as
        /// DBNull.Value, not null.
        /// </summary>
        public override object GetValue(object component) {
            System.Data.IDataReader reader = (System.Data.IDataReader)component;
            return reader.GetValue(this.ordinal);
        }
    }
}
