/*
 * Declares the delegate for chart-update notifications and the settings a forecaster control
 * exposes: range item, columns, selected row, row and growth-rate options, number format and
 * currency symbol, plus an EndEdit method.
 */
using System.Windows.Forms;
using Renvetro.Tables;

namespace Renvetro.Forecaster
{
    #region delegate
    /// <summary>
    /// Handlers get only the sender, with no event arguments.
    /// </summary>
    public delegate void UpdateChartDelegate(object sender);
    #endregion

    #region interface
    public interface IForecasterControl
    {
        #region property
        RangeItem RangeItem { get; set; }
        ForecasterColumnCollection Columns { get; set; }
        int SelectedRow { get; set; }
        bool UseMultipleRows { get; set; }
        bool UseGrowthRate { get; set; }
        bool UseFirstColumnAsRowLabel { get; set; }
        string NumberFormat { get; set; }
        #endregion

        #region methods
        void EndEdit();
        #endregion

        string CurrencySymbol { get; set; }
    }
    #endregion
}
