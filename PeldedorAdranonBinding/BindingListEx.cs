/*
 * Extends BindingList with ITypedList support, string-key lookup, property sorting and a
 * BindingSource that wraps the list itself. Initialize caches the browsable properties of T,
 * resolves an optional key property by name and forwards the BindingSource's position changes to
 * PositionChanged. Add and Insert reset the bindings and then raise Changed, while Clear suspends
 * binding around the clear. Every key lookup goes through FindCore, which matches string property
 * values. Sorting goes through ApplySortCore and the nested PropertyComparer, and Sort() reapplies
 * the last property and direction given to the Sort overloads.
 */
using System;
using System.Collections.Generic;

using System.ComponentModel;

using System.Collections;

using System.Windows.Forms;

using Peldedor.Adranon.ValueTypes;

namespace Peldedor.Adranon.Binding
{
    [Serializable]
    public class BindingListEx<T> : BindingList<T>, ITypedList
    {
        /// <summary>
        /// Set only when a key field name matches a property of T; while null, FindCore returns -1,
        /// so Contains(key) is false and Find(key) returns default(T).
        /// </summary>
        [NonSerialized()]
        private PropertyDescriptor _keyProperty;

        /// <summary>
        /// Reported through IsSortedCore; ApplySortCore sets or clears it and RemoveSortCore clears
        /// it.
        /// </summary>
        private bool _isSorted;
        /// <summary>
        /// Starts as Ascending, the enum's zero value, so Sort(property) sorts ascending until a
        /// direction is given.
        /// </summary>
        private ListSortDirection _dir;
        [NonSerialized()]
        private PropertyDescriptorCollection _shape;
        [NonSerialized()]
        private PropertyDescriptor _sort;
        public delegate System.EventHandler<BindingChangedEventArgs<T>> ChangedDelegate(BindingChangedEventArgs<T> bcea);
        public delegate void PositionChangedDelegate(object sender, EventArgs e);
        private ChangedDelegate _changed;
        private PositionChangedDelegate _positionChanged;
        /// <summary>
        /// Handlers are added and removed under a lock on the list instance.
        /// </summary>
        public event ChangedDelegate Changed { add { lock (this) this._changed += value; } remove { lock (this) this._changed -= value; } }
        public event PositionChangedDelegate PositionChanged { add { lock (this) this._positionChanged += value; } remove { lock (this) this._positionChanged -= value; } }

        [NonSerialized()]
        private CurrencyManager _cm;
        /// <summary>
        /// It is not serialized, so after deserialization it is null until Initialize runs again,
        /// which is why Clear and AddNotify check it.
        /// </summary>
        [NonSerialized()]
        private BindingSource _bs;
        public System.Windows.Forms.BindingSource BindingSource
        {
            get { return _bs; }
        }

        /// <summary>
        /// The sender is the CurrencyManager, and handlers of PositionChanged receive that same
        /// sender.
        /// </summary>
        private void Position_Changed(object sender, System.EventArgs e)
        {
            System.Console.WriteLine(((BindingManagerBase)sender).Position);
            if (_positionChanged != null)
            {
                _positionChanged(sender, e);
            }
        }

        private System.Boolean _sortColumns = true;

        public BindingListEx()
        {
            Initialize(String.Empty);
        }

        public BindingListEx(System.String keyFieldName)
        {
            Initialize(keyFieldName);
        }

        /// <summary>
        /// _sortColumns is set before GetShape because GetShape reads it. The key name is matched
        /// ignoring case, so "id" finds a property named "Id", and an unmatched name leaves the key
        /// property null.
        /// </summary>
        private void Initialize(System.String keyFieldName)
        {
            this._sortColumns = true;
            this._shape = GetShape();
            if (!StringsEx.IsEmptyOrNull(keyFieldName))
            {
                PropertyDescriptorCollection pdc = TypeDescriptor.GetProperties(typeof(T));
                this._keyProperty = pdc.Find(keyFieldName, true);
            }
            this._bs = new BindingSource();
            this._cm = _bs.CurrencyManager;
            this._bs.DataSource = this;
            // The CurrencyManager's PositionChanged event is routed to Position_Changed, which
            // then raises PositionChanged.
            _cm.PositionChanged += Position_Changed;
        }

        /// <summary>
        /// Like the other members declared with new, this hides the base member and runs only when
        /// called through a BindingListEx reference. Suspending binding first keeps the bound
        /// controls from reacting while the items are removed.
        /// </summary>
        public new void Clear()
        {
            if (_bs != null) { _bs.SuspendBinding(); }
            base.ClearItems();
            if (_bs != null) { _bs.ResumeBinding(); }
        }

        public new void ClearItems()
        {
            Clear();
        }

        public new void Add(T item)
        {
            base.Add(item);
            AddNotify(item);
        }

        public new void Insert(System.Int32 index, T item)
        {
            base.Insert(index, item);
            AddNotify(item);
        }
        /// <summary>
        /// ResetBindings(false) tells the controls that the items changed but the property schema
        /// did not. Changed receives the added item as both of its item arguments.
        /// </summary>
        private void AddNotify(T item)
        {
            if (_bs != null) { _bs.ResetBindings(false); }
            if (_changed != null)
            {
                BindingChangedEventArgs<T> be = new BindingChangedEventArgs<T>(BindingChangeType.Added, item, item);
                _changed(be);
            }
        }

        public System.Boolean Contains(System.String key)
        {
            return (FindCore(_keyProperty, key) > -1);
        }
        public System.Boolean Contains(System.String fieldNameAsKey, System.String key)
        {
            PropertyDescriptorCollection pdc = TypeDescriptor.GetProperties(typeof(T));
            PropertyDescriptor pd = pdc.Find(fieldNameAsKey, true);
            return (FindCore(pd, key) > -1);
        }

        public T Find(System.String key)
        {
            System.Int32 idx = FindCore(_keyProperty, key);
            if (idx > -1)
            {
                return this.Items[idx];
            }
            return default(T);
        }
        public T Find(System.String fieldNameAsKey, System.String key)
        {
            PropertyDescriptorCollection pdc = TypeDescriptor.GetProperties(typeof(T));
            PropertyDescriptor pd = pdc.Find(fieldNameAsKey, true);
            System.Int32 idx = FindCore(pd, key);
            if (idx > -1)
            {
                return this.Items[idx];
            }
            return default(T);
        }
        /// <summary>
        /// An absent key gives index -1, which the indexer rejects with an exception, whereas Find
        /// returns default(T) instead.
        /// </summary>
        public T Item(System.String key)
        {
            System.Int32 idx = FindCore(_keyProperty, key);
            return this.Items[idx];
        }
        public T Item(System.Int32 index)
        {
            return this.Items[index];
        }
        public T Item(System.String fieldNameAsKey, System.String key)
        {
            PropertyDescriptorCollection pdc = TypeDescriptor.GetProperties(typeof(T));
            PropertyDescriptor pd = pdc.Find(fieldNameAsKey, true);
            return this.Items[FindCore(pd, key)];
        }
        protected override bool SupportsSearchingCore { get { return true; } }
        /// <summary>
        /// The search is linear and each property value is cast to string, so the key property must
        /// be of type string. The == operator compares strings ordinally and case-sensitively. The
        /// first match is returned as its index.
        /// </summary>
        protected override int FindCore(PropertyDescriptor property, object key)
        {
            if (property == null) { return -1; }

            foreach (T item in (List<T>)this.Items)
            {
                string itemKey = (string)property.GetValue(item);
                if ((string)key == itemKey)
                {
                    return this.IndexOf(item);
                }
            }

            return -1;
        }



        // -------------------------------
        // ITypedList Interface Support
        // -------------------------------
        public bool SortColumns
        {
            get { return _sortColumns; }
            // An unchanged value does nothing. Otherwise the shape is rebuilt and a
            // PropertyDescriptorChanged notification is raised, so bound controls rebuild their
            // columns.
            set
            {
                if (value != _sortColumns)
                {
                    _sortColumns = value;
                    _shape = GetShape();
                    OnListChanged(new ListChangedEventArgs(ListChangedType.PropertyDescriptorChanged, -1));
                }
            }
        }

        /// <summary>
        /// If no property has been chosen yet, _sort is null and ApplySortCore only clears
        /// _isSorted.
        /// </summary>
        public void Sort()
        {
            ApplySortCore(_sort, _dir);
        }

        /// <summary>
        /// The name is looked up in _shape, so only browsable properties can be sort keys, and an
        /// unknown name leaves the list unsorted.
        /// </summary>
        public void Sort(string property)
        {
            _sort = FindPropertyDescriptor(property);
            ApplySortCore(_sort, _dir);
        }

        public void Sort(string property, ListSortDirection direction)
        {
            _sort = FindPropertyDescriptor(property);
            _dir = direction;
            ApplySortCore(_sort, _dir);
        }

        // ------------------------------
        // Sort Support
        // ------------------------------
        protected override bool SupportsSortingCore
        {
            get
            {
                return true;
            }
        }

        /// <summary>
        /// List&lt;T&gt;.Sort is not stable, so items with equal keys may change their relative
        /// order. A Reset notification makes bound controls reload every row. A call through the
        /// base ApplySort does not update _sort or _dir.
        /// </summary>
        protected override void ApplySortCore(PropertyDescriptor property, ListSortDirection direction)
        {
            List<T> list = this.Items as List<T>;

            if (list != null && property != null)
            {
                PropertyComparer<T> pc = new PropertyComparer<T>(property, direction);

                list.Sort(pc);

                _isSorted = true;
                OnListChanged(new ListChangedEventArgs(ListChangedType.Reset, -1));
            }
            else
            {
                _isSorted = false;
            }
        }

        /// <summary>
        /// Reads the same property from both items and orders them by its value in the requested
        /// direction.
        /// </summary>
        internal class PropertyComparer<TKey> : IComparer<TKey>
        {
            private PropertyDescriptor _property;
            private ListSortDirection _direction;

            public PropertyComparer(PropertyDescriptor property, ListSortDirection direction)
            {
                _property = property;
                _direction = direction;
            }

            public int Compare(TKey xVal, TKey yVal)
            {
                // get property values
                object xValue = GetPropertyValue(xVal, _property);
                object yValue = GetPropertyValue(yVal, _property);

                // determine sort direction
                if (_direction == ListSortDirection.Ascending)
                    return CompareAscending(xValue, yValue);
                else
                    return CompareDescending(xValue, yValue);
            }

            public bool Equals(TKey xVal, TKey yVal)
            {
                return (xVal.Equals(yVal));
            }

            public int GetHashCode(TKey obj)
            {
                return obj.GetHashCode();
            }

            /// <summary>
            /// A null value sorts before any other value, and two nulls are equal. Values that are
            /// not IComparable and not equal are compared by their ToString text using the current
            /// culture. For example, keys 3, null and 1 sort ascending as null, 1, 3.
            /// </summary>
            private int CompareAscending(object xValue, object yValue)
            {
                int result;

                // if values implement IComparable 
                if (xValue == null)
                    result = (yValue == null) ? 0 : -1;
                else if (yValue == null)
                    result = 1;
                else if (xValue is IComparable)
                    result = ((IComparable)xValue).CompareTo(yValue);
                else if (xValue.Equals(yValue))      // if values don't implement IComparable but are equivalent 
                    result = 0;
                else    // values don't implement IComparable and are not equivalent, so compare as string values 
                    result = xValue.ToString().CompareTo(yValue.ToString());

                // return result
                return result;
            }

            /// <summary>
            /// The ascending result is negated, so the keys 3, null and 1 become 3, 1, null.
            /// </summary>
            private int CompareDescending(object xValue, object yValue)
            {
                // return result 
                return CompareAscending(xValue, yValue) * (-1);
            }

            private object GetPropertyValue(TKey value, PropertyDescriptor property)
            {
                // return property value
                return property.GetValue(value);
            }
        }

        protected override bool IsSortedCore
        {
            get { return _isSorted; }
        }

        /// <summary>
        /// Only the flag is cleared, and the items keep their current sorted order.
        /// </summary>
        protected override void RemoveSortCore()
        {
            _isSorted = false;
        }

        private PropertyDescriptor FindPropertyDescriptor(string property)
        {
            PropertyDescriptor pd = null;
            if (_shape != null)
            {
                pd = _shape.Find(property, true);
            }
            return pd;
        }




        /// <summary>
        /// Only properties marked Browsable(true) are included, and
        /// PropertyDescriptorCollection.Sort() orders them by name.
        /// </summary>
        private System.ComponentModel.PropertyDescriptorCollection GetShape()
        {
            // Get shape of T type
            Type type = typeof(T);
            PropertyDescriptorCollection propCol =
               TypeDescriptor.GetProperties(type,
                  new Attribute[] { new BrowsableAttribute(true) });

            // Optionally sort by alpha
            if (_sortColumns)
            {
                propCol = propCol.Sort();
            }
            return propCol;
        }

        /// <summary>
        /// A null accessor array describes the items of this list itself. Otherwise the first
        /// accessor is a property that holds a child list, and the properties of that list's items
        /// are returned.
        /// </summary>
        public PropertyDescriptorCollection
              GetItemProperties(PropertyDescriptor[] listAccessors)
        {
            PropertyDescriptorCollection props = null;
            if (listAccessors == null)
            {
                props = _shape;
            }
            else
            {
                props = ListBindingHelper.GetListItemProperties(
                   listAccessors[0].PropertyType);
            }
            return props;
        }

        /// <summary>
        /// The list name is the simple type name of T, whatever accessors are passed in.
        /// </summary>
        public string GetListName(PropertyDescriptor[] listAccessors)
        {
            return typeof(T).Name;
        }
    }
}
