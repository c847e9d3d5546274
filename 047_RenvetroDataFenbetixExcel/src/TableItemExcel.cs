/*
 * Table item for one worksheet, serialized under the TableItem root. The parameterless constructor
 * serves XmlSerializer, while the workbook constructor lets the item default its blocks from the
 * sheet.
 */
using Renvetro.Tables;
using Renvetro.Tables.SSGear;
using System.Xml.Serialization;

namespace Renvetro.Data.Fenbetix.Excel {
    [XmlRoot("TableItem")]
    public class TableItemExcel : TableItem {
        private Workbook _workbook;
        private RangeItemCollection _tableBlocks;

        public TableItemExcel() {
        }
        public TableItemExcel(Renvetro.Tables.SSGear.Workbook workbook) {
            _workbook = workbook;
        }

        [XmlArray("TableBlocks")]
        [XmlArrayItem("Block")]
        public override RangeItemCollection Tableblocks {
            get {
                //If there are not blocks in the collection than add one for the entire Worksheet
                if (base.Tableblocks.Count == 0 && _workbook != null) {
                    base.Tableblocks.Add(_workbook.GetRangeItem(ID, true));
                }
                return base.Tableblocks;
            }
            set {
                base.Tableblocks = value;
                OnPropertyChanged("TableBlocks");
            }
        }
    }
}
