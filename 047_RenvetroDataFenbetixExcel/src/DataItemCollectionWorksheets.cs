/*
 * Holds the table items made from a workbook's worksheets as one named data group tied to its
 * Excel document.
 */
using Renvetro.Data;
using System.Xml.Serialization;
using Renvetro.Data.Fenbetix.Excel;
using Renvetro.Tables.SSGear;

namespace Renvetro.Data.Fenbetix.Excel {
    public class DataItemCollectionWorksheets : DataItemCollection<TableItem> {
        private object internalWorksheetCollection;
        private string _groupName;
        private ExcelDocument _excelDocument;
        private SpreadsheetGear.IWorkbook _internalworkbook;
        private Workbook _workbook;
        private bool _isDirty;

        public DataItemCollectionWorksheets(string groupName, ExcelDocument excelDocument) {
            _groupName = groupName;
            // ID equals the group name, the "Tables" name that the factory's relation nodes point
            // each sheet at.
            ID = groupName;
            _excelDocument = excelDocument;
        }
    }
}
