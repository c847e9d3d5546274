Namespace Windows.Forms
    ''' <summary>
    ''' Base class for the insert function command. Every instance builds and keeps its own list of
    ''' function names.
    ''' </summary>
    Public MustInherit Class InsertFunctionCommand
        Implements Views.ICommand

        ''' <summary>
        ''' Raised only through OnAfterExecute. Handlers get whatever sender that caller passes,
        ''' which need not be this command.
        ''' </summary>
        Public Event AfterExecute(ByVal sender As Object) Implements Views.ICommand.AfterExecute
        ''' <summary>
        ''' Initialized at declaration, so the list already exists when the constructor body starts
        ''' adding to it.
        ''' </summary>
        Private _functionNames As New List(Of String)
        ''' <summary>
        ''' Enabled and Execute each come as a parameterless form and an Object form, both abstract.
        ''' A derived class must implement all seven ICommand members declared here before it can be
        ''' instantiated.
        ''' </summary>
        Public MustOverride Function Enabled() As Boolean Implements Views.ICommand.Enabled
        Public MustOverride Function Enabled(ByVal args As Object) As Boolean Implements Views.ICommand.Enabled
        Public MustOverride Sub Execute() Implements Views.ICommand.Execute
        Public MustOverride Sub Execute(ByVal args As Object) Implements Views.ICommand.Execute
        ''' <summary>
        ''' ID is abstract and read-write, so the derived class decides where the value is stored.
        ''' </summary>
        Public MustOverride Property ID() As String Implements Views.ICommand.ID
        Public MustOverride Function State() As Boolean Implements Views.ICommand.State
        Public MustOverride Function Value() As Object Implements Views.ICommand.Value

        ''' <summary>
        ''' Adds 116 names in exactly the order written, and FunctionNames returns them in that
        ''' order. No sorting, duplicate check or case folding is applied.
        ''' </summary>
        Public Sub New()
            ' All names are upper-case ASCII and are written in ascending ordinal order. Until a
            ' caller changes the list, FunctionNames(0) is "ABS", FunctionNames(115) is "YEAR",
            ' and BinarySearch with StringComparer.Ordinal finds entries. Contains uses
            ' case-sensitive matching, so Contains("sum") is False while Contains("SUM") is True.
            _functionNames.Add("ABS")
            _functionNames.Add("AND")
            _functionNames.Add("ASC")
            _functionNames.Add("AVERAGE")
            _functionNames.Add("CEILING")
            _functionNames.Add("CHAR")
            _functionNames.Add("CHOOSE")
            _functionNames.Add("CLEAN")
            _functionNames.Add("COLUMN")
            _functionNames.Add("COLUMNS")
            _functionNames.Add("CONCATENATE")
            _functionNames.Add("COUNT")
            _functionNames.Add("COUNTA")
            _functionNames.Add("COUNTIF")
            _functionNames.Add("DATE")
            _functionNames.Add("DATEVALUE")
            _functionNames.Add("DAY")
            ' DAYS360 is the only name with digits, so a check that allows letters only would
            ' reject it.
            _functionNames.Add("DAYS360")
            _functionNames.Add("DB")
            _functionNames.Add("DBCS")
            _functionNames.Add("DDB")
            _functionNames.Add("DOLLAR")
            ' ERROR.TYPE is the only name with a dot. A letters-only check, or code that splits on
            ' ".", would mishandle it.
            _functionNames.Add("ERROR.TYPE")
            _functionNames.Add("EVEN")
            _functionNames.Add("EXACT")
            _functionNames.Add("EXP")
            _functionNames.Add("FACT")
            ' FALSE and TRUE are stored as function names alongside the others. Code that filters
            ' boolean literals out of input must not drop them from this list.
            _functionNames.Add("FALSE")
            _functionNames.Add("FIND")
            _functionNames.Add("FINDB")
            _functionNames.Add("FIXED")
            _functionNames.Add("FLOOR")
            _functionNames.Add("FV")
            _functionNames.Add("HLOOKUP")
            _functionNames.Add("HOUR")
            _functionNames.Add("IF")
            _functionNames.Add("INDIRECT")
            _functionNames.Add("INT")
            _functionNames.Add("IPMT")
            _functionNames.Add("IRR")
            _functionNames.Add("ISBLANK")
            _functionNames.Add("ISERR")
            _functionNames.Add("ISERROR")
            _functionNames.Add("ISLOGICAL")
            _functionNames.Add("ISNA")
            _functionNames.Add("ISNONTEXT")
            _functionNames.Add("ISNUMBER")
            _functionNames.Add("ISREF")
            _functionNames.Add("ISTEXT")
            _functionNames.Add("LEFT")
            _functionNames.Add("LEN")
            _functionNames.Add("LOOKUP")
            _functionNames.Add("LOWER")
            _functionNames.Add("MATCH")
            _functionNames.Add("MAX")
            _functionNames.Add("MID")
            _functionNames.Add("MIN")
            _functionNames.Add("MINUTE")
            _functionNames.Add("MIRR")
            _functionNames.Add("MOD")
            _functionNames.Add("MONTH")
            ' N and T are single letters. A prefix search on "N" matches six entries: N, NA, NOT,
            ' NOW, NPER and NPV. A search on "T" matches T and the nine names that follow it.
            _functionNames.Add("N")
            _functionNames.Add("NA")
            _functionNames.Add("NOT")
            _functionNames.Add("NOW")
            _functionNames.Add("NPER")
            _functionNames.Add("NPV")
            _functionNames.Add("ODD")
            _functionNames.Add("OFFSET")
            _functionNames.Add("OR")
            _functionNames.Add("PI")
            _functionNames.Add("PMT")
            _functionNames.Add("PPMT")
            _functionNames.Add("PRODUCT")
            _functionNames.Add("PROPER")
            _functionNames.Add("PV")
            _functionNames.Add("RAND")
            _functionNames.Add("RATE")
            _functionNames.Add("REPLACE")
            _functionNames.Add("REPT")
            _functionNames.Add("RIGHT")
            _functionNames.Add("ROUND")
            _functionNames.Add("ROUNDDOWN")
            _functionNames.Add("ROUNDUP")
            _functionNames.Add("ROW")
            _functionNames.Add("ROWS")
            _functionNames.Add("SEARCH")
            _functionNames.Add("SECOND")
            _functionNames.Add("SIGN")
            _functionNames.Add("SQRT")
            _functionNames.Add("STDEV")
            _functionNames.Add("STDEVP")
            _functionNames.Add("SUBSTITUTE")
            _functionNames.Add("SUM")
            _functionNames.Add("SUMIF")
            _functionNames.Add("SUMPRODUCT")
            _functionNames.Add("SUMSQ")
            _functionNames.Add("SYD")
            _functionNames.Add("T")
            _functionNames.Add("TEXT")
            _functionNames.Add("TIME")
            _functionNames.Add("TIMEVALUE")
            _functionNames.Add("TODAY")
            _functionNames.Add("TRIM")
            _functionNames.Add("TRUE")
            _functionNames.Add("TRUNC")
            _functionNames.Add("TYPE")
            _functionNames.Add("UPPER")
            _functionNames.Add("USDOLLAR")
            _functionNames.Add("VALUE")
            _functionNames.Add("VAR")
            _functionNames.Add("VARP")
            _functionNames.Add("VDB")
            _functionNames.Add("VLOOKUP")
            _functionNames.Add("WEEKDAY")
            ' YEAR is the last entry, so Count is 116 at the end of construction.
            _functionNames.Add("YEAR")
        End Sub

        ''' <summary>
        ''' Returns the live list, not a copy. An Add, Remove or Sort by any caller changes what
        ''' every later caller of this instance sees.
        ''' </summary>
        Public ReadOnly Property FunctionNames() As List(Of String)
            Get
                ' The field is private and assigned only at its declaration, so this never returns
                ' Nothing. It returns the same instance for the object's whole lifetime.
                Return _functionNames
            End Get
        End Property

        ''' <summary>
        ''' Public because AfterExecute can only be raised inside this class. Derived classes and
        ''' owners use this to raise it.
        ''' </summary>
        Public Sub OnAfterExecute(ByVal sender As Object)
            ' RaiseEvent does nothing when no handler is attached, so this can be called without
            ' checking for subscribers.
            RaiseEvent AfterExecute(sender)
        End Sub

    End Class
End Namespace
