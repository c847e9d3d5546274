/*
 * Reads delimited text, comma- or tab-separated by default, as forward-only rows with typed
 * columns. GetItemProperties reads the first line, and usually the second, to decide whether there
 * is a header and to infer each column as double, DateTime or string; it leaves one line read
 * ahead in nextLine. MoveNext moves that lookahead into currentLine and reads the next line.
 * Current splits currentLine into the shared values array and returns the provider itself, and
 * each TextColumnDescriptor converts its own slot of values. Open must run before any reading,
 * since it sets the separators, culture and decimal separator and resets any earlier Separators or
 * Culture setting.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using System.Text;
using DravoTec.WinForms.Internal;
namespace DravoTec.WinForms.DataProviders {
    public class TextProvider : IDataProvider {
        private TextReader reader;
        private char[] separators;
        private string nextLine;
        private string currentLine;
        private StringBuilder buffer;
        private string token;
        private int columnCount;
        private bool hasColumnNames;
        private char decimalSeparator;
        /// <summary>
        /// Set only when Open created the reader from a file name; reaching the end of input then
        /// closes it, while a caller-supplied reader stays open.
        /// </summary>
        private bool ownsReader;
        private PropertyDescriptorCollection properties;
        private string dateFormat;
        /// <summary>
        /// Raw field text of the current row, one slot per column. Current refills it and the
        /// column descriptors read from it.
        /// </summary>
        private string[] values;
        private CultureInfo culture;
        public TextProvider() {
        }
        public TextProvider(string fileName) {
            this.Open(fileName);
        }
        public TextProvider(TextReader reader) {
            this.Open(reader);
        }
        /// <summary>
        /// Installs the defaults: comma or tab separators, en-US culture with '.' decimals, no
        /// header and no cached columns. Both Open overloads call this, so set Separators and
        /// Culture after Open. DateFormat is not reset.
        /// </summary>
        private void Initialize() {
            this.separators = new char[]{',', '\t'};
            this.buffer = new System.Text.StringBuilder();
            this.hasColumnNames = false;
            this.decimalSeparator = '.';
            this.culture = new CultureInfo("en-US");
            this.properties = null;
        }
        public void Open(string fileName) {
            this.reader = System.IO.File.OpenText(fileName);
            this.ownsReader = true;
            this.Initialize();
        }
        public void Open(TextReader reader) {
            this.reader = reader;
            this.ownsReader = false;
            this.Initialize();
        }
        public void Close() {
            if (this.reader != null) {
                // Close always closes the reader, including one passed to Open(TextReader).
                this.reader.Close();
                this.reader = null;
            }
            this.properties = null;
        }
        object IDataProvider.Current {
            get {
                ParseFlags flags;
                int position = 0;
                // Each read re-parses currentLine from its start, so MoveNext must come first;
                // before that currentLine is null. Fields beyond columnCount are ignored.
                int length = currentLine.Length;
                for (int column = 0; column < columnCount; column++) {
                    flags = this.ParseField(currentLine, length, ref position, false);
                    this.values[column] = token;
                    if ((flags & ParseFlags.EndOfLine) != 0) {
                        // Once the line runs out, the remaining columns get null, which GetValue
                        // turns into a null value.
                        column++;
                        while (column < columnCount) {
                            this.values[column] = null;
                            column++;
                        }
                    }
                }
                // The provider itself is the row object, and the descriptors read values through
                // it.
                return this;
            }
        }
        PropertyDescriptorCollection IDataProvider.GetItemProperties() {
            ParseFlags flags;
            int column;
            bool hasLegend;
            char firstChar;
            System.Collections.ArrayList columns;
            bool allStrings;
            int length, position;
            System.Type type;
            string name;
            // Columns are inferred only once; the result is cached until Close or the next Open.
            if (this.properties != null) {
                return this.properties;
            }
            hasLegend = false;
            // Unless DateFormat was set, dates are recognised in the culture's short date pattern.
            if (this.dateFormat == null) {
                this.dateFormat = this.culture.DateTimeFormat.ShortDatePattern;
            }
            nextLine = reader.ReadLine();
            // Empty input has no columns and no rows.
            if (nextLine == null) {
                this.properties = new PropertyDescriptorCollection(new PropertyDescriptor[0]);
                return this.properties;
            }
            // A line starting with a separator means an empty top-left cell, which marks both a
            // header row and a legend column; an empty first line is one empty data field.
            firstChar = nextLine.Length > 0 ? nextLine[0] : '\0';
            foreach (char separator in separators) {
                if (separator == firstChar) {
                    hasColumnNames = true;
                    hasLegend = true;
                    break;
                }
            }
            columns = new System.Collections.ArrayList();
            allStrings = true;
            length = nextLine.Length;
            position = 0;
            column = 0;
            if (hasLegend) {
                // Steps past the leading separator, so column 0 holds each data row's first field
                // under the name Legend.
                position++;
                columns.Add(new TextColumnDescriptor(0, "Legend", typeof(string)));
                column++;
            }
            while (true) {
                flags = this.ParseField(nextLine, length, ref position, true);
                // A single double or DateTime field makes the first line count as data rather than
                // a header.
                type = this.GetFieldType(flags);
                name = token.Trim();
                // Names come from the trimmed first-line fields and fall back to the column index.
                // When the first line turns out to be data, these names are its values.
                columns.Add(new TextColumnDescriptor(column, (name.Length > 0 ? name : column.ToString(culture)), type));
                if (type != typeof(string)) {
                    allStrings = false;
                }
                if ((flags & ParseFlags.EndOfLine) != 0) {
                    break;
                }
                column++;
            }
            columnCount = columns.Count;
            this.values = new string[columnCount];
            // Example: "Name,Price" is all strings, so it becomes the header, and the next line,
            // say "Apple,1.5", retypes the columns as string and double. A first line "Apple,1.5"
            // is not all strings, so it stays in nextLine as the first data row and no ColumnNames
            // flag is reported.
            if (allStrings || hasColumnNames) {
                nextLine = reader.ReadLine();
                length = nextLine == null ? 0 : nextLine.Length;
                position = 0;
                column = 0;
                if (hasLegend) {
                    // The legend field of the typing line is parsed only to skip past it.
                    this.ParseField(nextLine, length, ref position, true);
                    column++;
                }
                // The typing line stays in nextLine, so MoveNext returns it as the first data row.
                // Columns past the end of a short typing line parse as empty fields, which count
                // as numeric and become double. If there is no second line, the header's types
                // stay.
                while (nextLine != null && column < columnCount) {
                    flags = this.ParseField(nextLine, length, ref position, true);
                    type = this.GetFieldType(flags);
                    TextColumnDescriptor header = (TextColumnDescriptor)columns[column];
                    TextColumnDescriptor descriptor = new TextColumnDescriptor(column, header.Name, type);
                    columns[column] = descriptor;
                    column++;
                }
                hasColumnNames = true;
            }
            PropertyDescriptor[] descriptors = (PropertyDescriptor[])columns.ToArray(typeof(PropertyDescriptor));
            this.properties = new PropertyDescriptorCollection(descriptors);
            return this.properties;
        }
        int IDataProvider.Position {
            get {
                return -1;
            }
            set {
            }
        }
        int IDataProvider.Count {
            get {
                return -1;
            }
        }
        bool IDataProvider.MoveNext() {
            // Calling MoveNext first starts column inference, which reads the header and typing
            // lines.
            if (this.properties == null) {
                ((IDataProvider)this).GetItemProperties();
            }
            // Each call moves the lookahead line forward and reads one more, so the end of input
            // is known one line early.
            this.currentLine = this.nextLine;
            if (currentLine == null) {
                // A reader passed in by the caller is left open for the caller to close.
                if (!this.ownsReader) {
                    return false;
                }
                this.reader.Close();
                this.reader = null;
                return false;
            }
            this.nextLine = this.reader.ReadLine();
            return true;
        }
        DataProviderFlags IDataProvider.Flags {
            get {
				DataProviderFlags f = DataProviderFlags.None;
                // ColumnNames is reported only when GetItemProperties treated the first line as a
                // header or found a legend.
                if (this.hasColumnNames) {
                    f |= DataProviderFlags.ColumnNames;
                }
                return f;
            }
        }
        event DataChangedEventHandler IDataProvider.DataChanged {
            add {
            }
            remove {
            }
        }
        public string Separators {
            get {
                return new string(this.separators);
            }
            set {
                // Each character of the string becomes a separator, replacing the defaults that
                // Open installs.
                this.separators = value.ToCharArray();
            }
        }
        public string DateFormat {
            get {
                return this.dateFormat;
            }
            set {
                this.dateFormat = value;
            }
        }
        public CultureInfo Culture {
            get {
                return this.culture;
            }
            set {
                this.culture = value;
                // Only the first character of the culture's decimal separator is used when judging
                // whether a field is numeric; double parsing in GetValue still uses the full
                // culture.
                this.decimalSeparator = this.culture.NumberFormat.NumberDecimalSeparator[0];
            }
        }
        /// <summary>
        /// Reads one field from position up to the next unquoted separator, leaves position just
        /// past that separator, and stores the unescaped text in token. A field counts as numeric
        /// when it holds only digits, the decimal separator and '-', so an empty field is numeric
        /// too. For "12.5,abc", the first call yields "12.5" as Numeric with position 5, and the
        /// second yields "abc" as Text with EndOfLine. In "a,b," the trailing separator ends the
        /// line after "b" without adding an empty column.
        /// </summary>
        private ParseFlags ParseField(string line, int length, ref int position, bool detectType) {
            char c;
            int count = 0;
            bool inQuotes = false;
            bool numeric = true;
            bool escaped = false;
            ParseFlags flags = 0;
            bool endOfField = false;
            bool append;
            this.buffer.Length = 0;
            for (; !endOfField && position < length; position = position + 1) {
                c = line[position];
                // Outside quotes, a backslash starts an escape and is buffered so the next
                // character can overwrite it; a second backslash cancels the escape and leaves one
                // backslash. Inside quotes the backslash is kept as is. The continue skips the
                // reset of escaped below.
                if (c == '\\') {
                    if (inQuotes) {
                        this.buffer.Append("\\");
                        count++;
                    } else {
                        escaped = !escaped;
                        if (escaped) {
                            this.buffer.Append('\\');
                            count++;
                            numeric = false;
                        }
                    }
                    continue;
                }
                // A NUL character ends the field and is not kept.
                if (c == '\0') {
                    endOfField = true;
                } else if (c == '"') {
                    // Quotes switch quoted mode and are dropped. An escaped quote outside quotes
                    // replaces the buffered backslash with a quote.
                    if (!escaped || inQuotes) {
                        inQuotes = !inQuotes;
                    } else {
                        this.buffer[count - 1] = '"';
                    }
                    numeric = false;
                } else if (c == 'n') {
                    // An escaped n becomes a CR LF pair: the buffered backslash turns into CR and
                    // LF is appended.
                    if (escaped) {
                        this.buffer[count - 1] = '\r';
                        this.buffer.Append('\n');
                    } else {
                        this.buffer.Append('n');
                    }
                    count++;
                    numeric = false;
                } else if (c == 't') {
                    // An escaped t overwrites the buffered backslash with a tab, so count already
                    // covers it.
                    if (escaped) {
                        this.buffer[count - 1] = '\t';
                    } else {
                        this.buffer.Append('t');
                        count++;
                    }
                    numeric = false;
                } else if (c != '\n' || count != 0) {
                    append = true;
                    // Digits, the decimal separator and '-' skip the separator test and keep the
                    // field numeric. An unquoted separator ends the field and is not buffered.
                    if ((c < '0' || c > '9') && c != this.decimalSeparator && c != '-') {
                        foreach (char separator in separators) {
                            if (separator == c) {
                                append = inQuotes;
                                endOfField = !inQuotes;
                                break;
                            }
                        }
                        if (!endOfField) {
                            numeric = false;
                        }
                    }
                    if (append) {
                        this.buffer.Append(c);
                        count++;
                    }
                }
                // Any character other than a backslash ends an escape.
                escaped = false;
            }
            this.token = this.buffer.ToString();
            if (detectType) {
                if (numeric) {
                    flags |= ParseFlags.Numeric;
                } else {
                    flags |= ParseFlags.Text;
                }
            }
            // ParseFlags.EndOfLine marks that the line is used up, which ends column scanning.
            if (position == length) {
                flags |= ParseFlags.EndOfLine;
            }
            return flags;
        }
        /// <summary>
        /// A numeric field wins first. Otherwise the token is typed DateTime when DateParser
        /// accepts it with dateFormat and culture, and string in every other case.
        /// </summary>
        private Type GetFieldType(ParseFlags flags) {
            System.DateTime date;
            if ((flags & ParseFlags.Numeric) != 0) {
                return typeof(double);
            }
            if (token == null) {
                return typeof(string);
            }
            if (DateParser.TryParse(token, dateFormat, culture, out date)) {
                return typeof(System.DateTime);
            }
            return typeof(string);
        }
        private class TextColumnDescriptor : TypedDescriptor {
            private int columnIndex;
            public TextColumnDescriptor(int columnIndex, string name, Type type) : base(name, type) {
                this.columnIndex = columnIndex;
            }
            /// <summary>
            /// Values are parsed on every read using the provider's culture and date format. An
            /// empty or missing field gives null. Text that fails to parse as the column's type,
            /// such as "n/a" in a double column, is returned as the raw string, and Decimal and
            /// other type codes also return the raw text.
            /// </summary>
            public override object GetValue(object component) {
                object value;
                TextProvider textProvider = (TextProvider)component;
                string text = textProvider.values[this.columnIndex];
                if (text == null)
                    return null;
                if (text.Length == 0)
                    return null;
                try {
                    TypeCode typeCode = System.Type.GetTypeCode(this.propertyType);
                    switch (typeCode) {
                        case TypeCode.Double:
                            value = double.Parse(text, textProvider.culture);
                            break;
                        case TypeCode.DateTime:
                            value = System.DateTime.ParseExact(text, textProvider.dateFormat, textProvider.culture);
                            break;
                        case TypeCode.String:
                            value = text;
                            break;
                        case TypeCode.Int32:
                            value = int.Parse(text, textProvider.culture);
                            break;
                        case TypeCode.Decimal:
                        default:
                            value = text;
                            break;
                    }
                }
                catch (FormatException) {
                    value = text;
                }
                return value;
            }
        }
    }
}
