/*
 * Holds forecaster columns keyed by their data property name, so each name appears at most once
 * and a column can be fetched by it.
 */
using System;
using System.Collections.ObjectModel;

namespace Renvetro.Forecaster
{
    public class ForecasterColumnCollection : KeyedCollection<string, ForecasterColumn>
    {
        public event UpdateChartDelegate UpdateChart;
        protected override string GetKeyForItem(ForecasterColumn item)
        {
            return item.DataPropertyName;
        }
        /// <summary>
        /// Returns null instead of throwing when the add fails, for example on a duplicate name or
        /// a null name.
        /// </summary>
        public ForecasterColumn Add(string dataPropertyName, string headerText)
        {
            try
            {
                ForecasterColumn forecasterColumn = new ForecasterColumn(dataPropertyName, headerText);
                Add(forecasterColumn);
                return forecasterColumn;
            }
            catch (Exception)
            {
                return null;
            }
        }
    }
}
