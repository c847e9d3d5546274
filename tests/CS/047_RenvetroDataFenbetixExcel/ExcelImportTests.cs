using System.IO;
using NPOI.HSSF.UserModel;
using Renvetro.Data.Fenbetix.Excel;
using Xunit;

namespace Renvetro.Tests
{
    public class ExcelImportTests
    {
        // Import of Excel sheets: each worksheet of an .xls becomes a table item whose one
        // block holds the sheet's used range, and the outline lists the sheets.
        [Fact]
        public void WorksheetsBecomeTables()
        {
            string path = Path.Combine(Path.GetTempPath(), "047_import_" + Path.GetRandomFileName() + ".xls");
            var book = new HSSFWorkbook();
            var sales = book.CreateSheet("Sales");
            var row = sales.CreateRow(0);
            row.CreateCell(0).SetCellValue("Units");
            row.CreateCell(1).SetCellValue(12);
            sales.CreateRow(1).CreateCell(1).SetCellFormula("B1*2");
            book.CreateSheet("Costs").CreateRow(0).CreateCell(0).SetCellValue("Rent");
            using (var fs = File.Create(path)) book.Write(fs);
            try
            {
                var model = new ExelContentModel();
                Assert.NotNull(model.OpenDocument(path));
                model.InitializeOutlines();

                var tables = model.Data.DataGroups["Tables"];
                Assert.Equal(2, tables.Count);
                var table = Assert.IsType<TableItemExcel>(tables[0]);
                Assert.Equal("Sales", table.ID);
                Assert.Equal("ImportedFromExcel", table.LastSavedID);
                // A copy of the table is read back from its XML into a table item without a workbook.
                var copy = (TableItemExcel)table.Clone();
                Assert.Equal(2, copy.Tableblocks[0].Rows.Count);
                // The import keeps a sheet as a plain table item read back from its XML.
                var plain = new Renvetro.Data.Fenbetix.TableItem();
                plain.Deserialize(table.Serialize());
                var block = plain.Tableblocks[0];
                Assert.Equal(2, block.Rows.Count);
                Assert.Equal("Units", block.Rows[0].Cells[0].Value);
                Assert.Equal(24.0, System.Convert.ToDouble(block.Rows[1].Cells[1].Value));
                Assert.Equal("Default", model.OutlineGroups[0].ID);
                Assert.Equal(2, model.OutlineGroups[0].Count);
            }
            finally { File.Delete(path); }
        }
    }
}
