/*
 * Compares two objects by one property for sorting, in ascending or descending order.
 */
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;

namespace QuareTix.MeteoSynModul
{
    public class PropertyComparer<T> : IComparer<T>
    {
        private PropertyDescriptor propertyDescriptor;
        private readonly IComparer comparer;
        private int reverse;

        public PropertyComparer(PropertyDescriptor property, ListSortDirection direction)
        {
            propertyDescriptor = property;
            // Builds Comparer<PropertyType>.Default by reflection so that values boxed by
            // PropertyDescriptor.GetValue can be compared through the non-generic IComparer.
            var comparerForPropertyType = typeof(Comparer<>).MakeGenericType(property.PropertyType);
            comparer = (System.Collections.IComparer)comparerForPropertyType.InvokeMember("Default", System.Reflection.BindingFlags.Static | System.Reflection.BindingFlags.GetProperty | System.Reflection.BindingFlags.Public, null, null, null);
            SetListSortDirection(direction);
        }

        #region IComparer<T> Members

        public int Compare(T x, T y)
        {
            // reverse is 1 or -1, so values 3 and 5 give a negative result ascending and a
            // positive one descending.
            return reverse * comparer.Compare(propertyDescriptor.GetValue(x), propertyDescriptor.GetValue(y));

            #endregion
        }

        private void SetPropertyDescriptor(PropertyDescriptor descriptor)
        {
            propertyDescriptor = descriptor;
        }

        private void SetListSortDirection(ListSortDirection direction)
        {
            reverse = direction == ListSortDirection.Ascending ? 1 : -1;
        }

        public void SetPropertyAndDirection(PropertyDescriptor descriptor, ListSortDirection direction)
        {
            // Only the descriptor and direction change; the comparer still belongs to the property
            // type given to the constructor.
            SetPropertyDescriptor(descriptor);
            SetListSortDirection(direction);
        }
    }
}
