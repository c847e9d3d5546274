/*
 * Describes one forecaster column: a header text and the name of a property on
 * Renvetro.Tables.Row, which is resolved by reflection into a PropertyInfo each time the name is
 * set.
 */
using System.Reflection;

namespace Renvetro.Forecaster
{
    public class ForecasterColumn
    {
        string _headerText;
        string _dataPropertyName;
        PropertyInfo _propertyInfo;

        public ForecasterColumn() { }
        public ForecasterColumn(string dataPropertyName, string headerText)
        {
            DataPropertyName = dataPropertyName;
            HeaderText = headerText;
        }
        public string DataPropertyName
        {
            get
            {
                return _dataPropertyName;
            }
            set
            {
                _dataPropertyName = value;
                // GetProperty yields null when Row has no public property of that name and throws
                // ArgumentNullException for a null name, so the constructor also throws in that
                // case.
                PropertyInfo = typeof(Renvetro.Tables.Row).GetProperty(_dataPropertyName);
            }
        }
        public string HeaderText
        {
            get
            {
                return _headerText;
            }
            set
            {
                _headerText = value;
            }
        }
        /// <summary>
        /// A value set here is replaced on the next DataPropertyName assignment.
        /// </summary>
        public PropertyInfo PropertyInfo
        {
            get
            {
                return _propertyInfo;
            }
            set
            {
                _propertyInfo = value;
            }
        }
    }
}
