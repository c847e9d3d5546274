/*
 * Adapts a WinForms BindingManagerBase to IDataProvider and adds a before-first cursor state,
 * which the manager itself does not have. The constructor resolves the data source to an
 * IBindingList, either directly or through IListSource, and forwards each of its ListChanged
 * notifications as a DataChanged event. Position, MoveNext and Current all work on the same
 * manager, so moving this provider also moves the bound manager's current item.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using DravoTec.WinForms.Internal;
namespace DravoTec.WinForms.DataProviders {
    internal class BindingManagerProvider : IDataProvider {
        private BindingManagerBase bindingManager;
        /// <summary>
        /// Starts true and stays true until a MoveNext finds rows or Position is set to zero or
        /// more. While it is true, Position reports -1 even though the manager sits on a real row.
        /// </summary>
        private bool beforeFirst;
        private object dataSource;
        private ListChangedEventHandler listChangedHandler;
        private event DataChangedEventHandler dataChanged;
        public BindingManagerProvider(BindingManagerBase bindingManager, object dataSource) {
            this.bindingManager = bindingManager;
            beforeFirst = true;
            this.dataSource = dataSource;
            listChangedHandler = new ListChangedEventHandler(this.OnListChanged);
            // Only a source that resolves to a binding list gets a DataChanged feed; any other
            // source is read without change notifications.
            IBindingList h = this.GetBindingList();
            if (h != null) {
                h.ListChanged += listChangedHandler;
            }
        }
        private IBindingList GetBindingList() {
            if (dataSource == null) {
                return null;
            }
            IBindingList h = dataSource as IBindingList;
            if (h != null) {
                return h;
            }
            IListSource i = dataSource as IListSource;
            if (i == null) {
                return null;
            }
            IList j = i.GetList();
            if (j == null) {
                return null;
            }
            return j as IBindingList;
        }
        PropertyDescriptorCollection IDataProvider.GetItemProperties() {
            // A manager over plain values such as strings reports no properties. In that case one
            // column named "this", typed from the current item, exposes the item itself.
            PropertyDescriptorCollection h = bindingManager.GetItemProperties();
            if (h.Count > 0) {
                return h;
            }
            PropertyDescriptor[] i = new PropertyDescriptor[1];
            i[0] = new TypedDescriptor("this", bindingManager.Current.GetType());
            return new PropertyDescriptorCollection(i);
        }
        object IDataProvider.Current {
            get {
                return bindingManager.Current;
            }
        }
        int IDataProvider.Position {
            get {
                if (!beforeFirst) {
                    return bindingManager.Position;
                }
                return -1;
            }
            set {
                // The manager cannot go below 0, so a negative value parks it at row 0 and sets
                // beforeFirst. For example, setting -1 reads back as -1 while the manager shows
                // row 0.
                bindingManager.Position = Math.Max(value, 0);
                beforeFirst = value < 0;
            }
        }
        int IDataProvider.Count {
            get {
                return bindingManager.Count;
            }
        }
        bool IDataProvider.MoveNext() {
            if (!beforeFirst) {
                if (bindingManager.Position != bindingManager.Count - 1) {
                    bindingManager.Position += 1;
                    return true;
                }
                return false;
            }
            // The first call does not move the manager: it only leaves the before-first state, at
            // the manager's current position, when there is at least one row. With three rows
            // starting at 0, calls return true (0), true (1), true (2), then false.
            beforeFirst = bindingManager.Count == 0;
            return !beforeFirst;
        }
        DataProviderFlags IDataProvider.Flags {
            get {
                return DataProviderFlags.ColumnNames | DataProviderFlags.DelayReadToBind | DataProviderFlags.ChangedEvent;
            }
        }
        private void OnListChanged(object sender, ListChangedEventArgs e) {
            // Every kind of list change, whether an add, delete, reset or item change, becomes the
            // same argument-less DataChanged.
            this.OnDataChanged(new DataChangedEventArgs());
        }
        private void OnDataChanged(DataChangedEventArgs e) {
            if (dataChanged != null) {
                dataChanged(this, e);
            }
        }
        event DataChangedEventHandler IDataProvider.DataChanged {
            add {
                dataChanged += value;
            }
            remove {
                dataChanged -= value;
            }
        }
    }
}
