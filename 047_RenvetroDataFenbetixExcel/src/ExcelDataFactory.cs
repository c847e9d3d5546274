/*
 * Builds the default data model for an opened Excel document in the shared ContentModel: one
 * "Tables" data group with a table item per worksheet, a "PlanSettings" setting group, and a
 * "Default" relation group linking each sheet to "Tables". InitializeOutlines turns each relation
 * group into an outline collection, either during full hydration or when called later.
 */
using System;
using Renvetro.Data;

namespace Renvetro.Data.Fenbetix.Excel {
    public class ExcelDataFactory : DataFactoryBase {
        private ExelContentModel _contentModel;

        public ExcelDataFactory(ExelContentModel contentModel)  {
            _contentModel = contentModel;
        }

        public override IDataItemCollection GetDataItemCollection(string configXML) {
            return null;
        }

        public ExelContentModel ContentModel {
            get {
                return _contentModel;
            }
            set {
                _contentModel = value;
            }
        }

        public void InitDefaultDataModel(ExcelDocument excelDocument, bool fullHydration) {
            //Create DataItemCollection add to ContentModel.DataGroups
            try {
                // The workbook set lock is held while the worksheets are read and is released in
                // the finally block, so it is freed even when building the group throws.
                excelDocument.WorkbookSet.Workbooks[0].WorkbookSet.GetLock();
                var dataItem = new DataItemCollectionWorksheets("Tables", excelDocument);

                foreach (SpreadsheetGear.IWorksheet sheet in excelDocument.WorkbookSet.Workbooks[0].Worksheets) {
                    // Each item gets the document's workbook so its Tableblocks can fall back to
                    // one block covering its whole sheet.
                    var tableItem = new Renvetro.Data.Fenbetix.Excel.TableItemExcel((Renvetro.Tables.SSGear.Workbook)excelDocument.Document);
                    tableItem.ID = sheet.Name;
                    tableItem.Title = sheet.Name;
                    tableItem.IsUserAdded = true;
                    tableItem.LastSavedID = "ImportedFromExcel";
                    dataItem.Add(tableItem);
                }
                ContentModel.Data.DataGroups.Add(dataItem);
            }
            catch (Exception) {
            }
            finally {
                excelDocument.WorkbookSet.Workbooks[0].WorkbookSet.ReleaseLock();
            }
            //Create settting groups, only one needed  for Default
            var sgPlan = new SettingItemCollection<SettingItemQualify>();
            // InitializeOutlines looks this group up by the "PlanSettings" ID, so it has to exist
            // before outlines are built.
            sgPlan.ID = "PlanSettings";
            sgPlan.Add(new SettingItemQualify("DocumentType", "Default"));
            ContentModel.Data.SettingGroups.Add(sgPlan);
            ////Create Relation Nodes
            try {
                excelDocument.WorkbookSet.Workbooks[0].WorkbookSet.GetLock();
                var gRels = new RelationNodeCollection();
                gRels.ID = "Default";
                foreach (SpreadsheetGear.IWorksheet sheet in excelDocument.WorkbookSet.Workbooks[0].Worksheets) {
                    gRels.Add(sheet.Name, "Tables");
                }
                ContentModel.Data.RelationshipGroups.Add(gRels);
                // Without full hydration the outlines are left for a later InitializeOutlines
                // call.
                if (fullHydration) {
                    InitializeOutlines();
                }
            }
            catch (Exception) {
            }
            finally {
                excelDocument.WorkbookSet.Workbooks[0].WorkbookSet.ReleaseLock();
            }
        }

        public void InitializeOutlines() {
            try {
                foreach (IRelationNodeCollection gRels in ContentModel.Data.RelationshipGroups) {
                    // Builds one outline collection per relation group, with the same ID; after
                    // InitDefaultDataModel that means one collection with ID "Default".
                    var factory = new OutlineFactory<OutlineNode>(ContentModel, gRels, ContentModel.Data.SettingGroups["PlanSettings"]);
                    IOutlineNodeCollection coOutlines = factory.CreateNodeCollection();
                    coOutlines.ID = gRels.ID;
                    ContentModel.OutlineGroups.Add(coOutlines);
                }
            }
            catch (Exception) {
            }
        }
    }
}
