/*
 * Content model for Excel files: it accepts only ExcelDocument. Each open goes through Documents
 * and then ExcelDataFactory, which fills the model's data, setting and relation groups. Outlines
 * are built during the open only when fullHydration is true; the one-argument overloads pass false
 * and leave them to InitializeOutlines.
 */
using System;
using System.IO;
using Renvetro.Data;
using Renvetro.Data.Fenbetix.Excel.My;
using SpreadsheetGear;

namespace Renvetro.Data.Fenbetix.Excel {
    public class ExelContentModel : ContentModel {

        public ExelContentModel() {
            // Clearing before adding leaves ExcelDocument as the only registered document type.
            Documents.DocTypes.Clear();
            Documents.DocTypes.Add(typeof(ExcelDocument));
        }

        public override void InitializeExpertModel() {

        }

        public override void InitializeOutlines() {
            // Nothing is built when no document is open or the first one is not an ExcelDocument.
            if (Documents != null && Documents.Count > 0) {
                if (Documents[0] is ExcelDocument) {
                    var factory = new ExcelDataFactory(this);
                    factory.InitializeOutlines();
                }
            }
        }

        public override void NotifyAfterMerge(object sender, AfterMergeEventArgs e) {
        }

        public override void NotifyDocumentCancelEvent(object sender, DocumentCancelEventArgs e) {
        }

        public override void NotifyDocumentEvent(object Sender, DocumentEventArgs e) {
        }

        /// <summary>
        /// Opening by name builds the tables and relations; the caller builds the outlines.
        /// </summary>
        public override IDocument OpenDocument(string fileName) {
            return OpenDocument(fileName, false);
        }

        public override IDocument OpenDocument(Stream st) {
            return OpenDocument(st, false);
        }

        public override IDocument OpenDocument(string fileName, bool fullHydration) {
            IDocument newDocument = Documents.Open(fileName);
            OpenDocumentSub(newDocument, fullHydration);
            return newDocument;
        }

        public override IDocument OpenDocument(Stream st, bool fullHydration) {
            IDocument newDocument = Documents.Open(st);
            OpenDocumentSub(newDocument, fullHydration);
            return newDocument;
        }

        private void OpenDocumentSub(IDocument newDocument, bool fullHydration) {
            try {
                // Documents of any other type are returned with the data model left unchanged.
                if (newDocument is ExcelDocument) {
                    var factory = new ExcelDataFactory(this);
                    factory.InitDefaultDataModel((ExcelDocument)newDocument, fullHydration);
                }
            }
            catch (Exception ex) {
                throw ex;
            }
        }

        /// <summary>
        /// The opened document itself is returned as its info, after the same non-hydrating open as
        /// OpenDocument.
        /// </summary>
        public override IDocumentInfo OpenDocumentInfo(string fileName) {
            return OpenDocument(fileName);
        }

        public override IDocumentInfo OpenDocumentInfo(Stream st) {
            return OpenDocument(st);
        }
    }
}
