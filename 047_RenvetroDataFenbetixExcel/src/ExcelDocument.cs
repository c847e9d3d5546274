/*
 * Wraps an Excel workbook opened from a path or a stream, with background calculation switched on.
 * If the direct open throws, it opens a copy instead. A stream is first written to a temp file. If
 * Excel is installed, it is driven through late-bound COM calls to open the file and save it under
 * a new temp name, and FileNameTemp keeps the path the retry opens.
 */
using System;
using Renvetro.Data;
using Renvetro.Tables.SSGear;
using Renvetro.Data.Fenbetix.Excel.My;
using SpreadsheetGear;
using System.IO;
using Microsoft.VisualBasic.CompilerServices;

namespace Renvetro.Data.Fenbetix.Excel {
    public class ExcelDocument : XLSDocument {
        private string _fileNameTemp;
        public ExcelDocument(string fileName) {
            Open(fileName);
            WorkbookSet.BackgroundCalculation = true;
        }

        public ExcelDocument(Stream st) {
            Open(st);
            WorkbookSet.BackgroundCalculation = true;
        }

        /// <summary>
        /// Any failure of the direct open leads to the copy; a failure opening the copy reaches the
        /// caller.
        /// </summary>
        public override void Open(string fileName) {
            try {
                base.Open(fileName);
            }
            catch (Exception) {
                try {
                    //This is a hack to get around locked Excel documents
                    //create temp file and open it
                    FileNameTemp = CreateTempFile(fileName);
                    base.Open(FileNameTemp);
                }
                catch (Exception exTemp) {
                    throw exTemp;
                }
            }
        }

        public override void Open(Stream st) {
            try {
                base.Open(st);
            }
            catch (Exception) {
                try {
                    //This is a hack to get around locked Excel documents
                    //create temp file and open it
                    FileNameTemp = CreateTempFile(st);
                    base.Open(FileNameTemp);
                }
                catch (Exception exTemp) {
                    throw exTemp;
                }
            }
        }

        private string CreateTempFile(Stream st) {
            string newFileName = MyProject.Computer.FileSystem.GetTempFileName();
            SaveStreamToFile(st, newFileName);
            return CreateTempFile(newFileName);
        }

        public string CreateTempFile(string fileName) {
            // Without a registered Excel ProgID the path is returned unchanged, so the retry opens
            // the same file, or for a stream the plain byte copy.
            Type excelType = Type.GetTypeFromProgID("Excel.Application");
            if (excelType == null) {
                return fileName;
            }

            object excel = Activator.CreateInstance(excelType);
            string tempFileName = MyProject.Computer.FileSystem.GetTempFileName();
            // GetTempFileName creates an empty file with the unique name; removing it lets saveas
            // write a new file there.
            if (MyProject.Computer.FileSystem.FileExists(tempFileName)) {
                MyProject.Computer.FileSystem.DeleteFile(tempFileName);
            }

            object workbook = null;
            try {
                object workbooks = NewLateBinding.LateGet(excel, null, "workbooks", new object[0], null, null, null);

                object[] arguments = new object[] { fileName };
                // A true copy-back flag lets the call write a by-reference argument back, and the
                // updated value then replaces fileName.
                bool[] copyBack = new bool[] { true };
                workbook = NewLateBinding.LateGet(workbooks, null, "open", arguments, null, null, copyBack);
                if (copyBack[0]) {
                    fileName = (string)Conversions.ChangeType(arguments[0], typeof(string));
                }

                // save a copy of the workbook in a temp location
                arguments = new object[] { tempFileName, 56 };
                copyBack = new bool[] { true, false };
                NewLateBinding.LateCall(workbook, null, "saveas", arguments, null, null, copyBack, true);
                if (copyBack[0]) {
                    tempFileName = (string)Conversions.ChangeType(arguments[0], typeof(string));
                }
            }
            finally {
                // Nested finally blocks make Excel quit even when closing the workbook throws, and
                // close is skipped if open never returned a workbook.
                try {
                    if (workbook != null) {
                        NewLateBinding.LateCall(workbook, null, "close", new object[0], null, null, null, true);
                    }
                }
                finally {
                    // Quits the application it started so no background instance stays running after the
                    // copy is saved or the attempt fails.
                    NewLateBinding.LateCall(excel, null, "quit", new object[0], null, null, null, true);
                }
            }

            return tempFileName;
        }

        /// <summary>
        /// Rewinds the stream and copies it one byte at a time, so the stream has to support
        /// Position and Length; a length of 3 runs i from 0 to 2, and an empty stream yields an
        /// empty file.
        /// </summary>
        static public bool SaveStreamToFile(Stream st, string path) {
            var stream = new FileStream(path, FileMode.Create, FileAccess.Write);
            var reader = new BinaryReader(st);
            var writer = new BinaryWriter(stream);

            st.Position = 0;
            {
                for (long i = 0, loopTo = st.Length - 1; i <= loopTo; i++) {
                    writer.Write(reader.ReadByte());
                }
            }
            // Closing the writer also closes the FileStream it wraps, releasing the file.
            writer.Close();
            return false;
        }

        /// <summary>
        /// Stays null when the direct open works; otherwise holds the path the retry opened.
        /// </summary>
        public string FileNameTemp {
            get {
                return _fileNameTemp;
            }
            set {
                _fileNameTemp = value;
            }
        }
    }
}
