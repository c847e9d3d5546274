Option Strict On
Imports System.Xml.Serialization

''' <summary>
''' Values have gaps. AfterBuildOutline is 6, counting on from BeforeBuildOutline = 5, and
''' BeforeNodeRemoved is 15.
''' </summary>
<CLSCompliant(True)> _
Public Enum OutlineFactoryAction
    Unknown
    BeforeNodeAdded
    AfterNodeAdded

    ''' <summary>
    ''' Fired by <code>OutlineBuilder</code> before building a new <code>IOutline</code>
    ''' </summary>
    BeforeBuildOutline = 5

    ''' <summary>
    ''' Fired by <code>OutlineBuilder</code> after a new <code>IOutline</code> was built
    ''' </summary>
    AfterBuildOutline

    ''' <summary>
    ''' Fired by <code>OutlineBuilder</code> before auto refresh the <code>IOutline</code>
    ''' </summary>
    BeforeAutoRefresh = 10

    BeforeNodeRemoved = 15
    NodeRemoved
End Enum
