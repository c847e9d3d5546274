/*
 * Multi-binding converter that returns true only when exactly two values are bound and the first
 * value's Equals accepts the second. It works one way only, since ConvertBack throws.
 */
namespace RENVETRO.Core.Helpers.Converters
{
    using System;
    using System.Globalization;
    using System.Windows.Data;

    public sealed class TwoItemsAreEqualConverter : IMultiValueConverter
    {
        public object Convert(object[] values, Type targetType, object parameter, CultureInfo culture)
        {
            if (values.Length != 2)
            {
                return false;
            }

            // A null first value gives false, even when the second value is also null.
            return values[0]?.Equals(values[1]) ?? false;
        }

        public object[] ConvertBack(object value, Type[] targetTypes, object parameter, CultureInfo culture)
        {
            throw new NotSupportedException();
        }
    }
}
