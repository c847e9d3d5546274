' Holds regular expression text for three jobs: removing unwanted markup, splitting HTML tags and
' style sheet blocks into tokens, and recognising CSS and HTML style values. The tokenising
' patterns are anchored with ^ and capture the token in group 1, so a reader can match at the
' start of the remaining input and consume one token at a time. StateMatchRegex compiles the value
' patterns.
Namespace Constant


    Public Class StateMatchRules

#Region "Exclusion Rules"

        ''' <summary>
        ''' Covers control characters and pipes, script and style blocks, javascript: attributes,
        ''' on...="..." event attributes, &lt;!...&gt; declarations, xml: prefixes, &amp;nbsp;
        ''' entities, and prefixed or &lt;?...?&gt; tags.
        ''' </summary>
        Public Shared Exclusion As String() = {"[\b\t\r\v\f\n\e\|]", _
                                               "<script.*?>.*?</script>", _
                                               "<style.*?>*?</style>|<style.*?>[^<]+</style>", _
                                               "<[^>]*=""javascript:[^""]*""[^>]*>", _
                                               "on[^=\s<>]+=""[^""]+""", _
                                                "<![^>]+>", _
                                               "xml:[^\s<>]+", _
                                               "&nbsp;", _
                                               "(<[/]*.?:[^>]+>|<\?[^>]+>)"}

#End Region

#Region "General Definition Rules"

        Public Shared End_Close_Tag As String = "^[\s]*(/>)"

        Public Shared Start_Close_Tag As String = "^[\s]*(</)"

        Public Shared Open_Tag As String = "^[\s]*(<[\s]*)"

        Public Shared Close_Tag As String = "^[\s]*([\s]*>)"

        ''' <summary>
        ''' Accepts quoted, loosely quoted and unquoted name=value pairs, as well as bare names. For
        ''' example, name="x" matches whole, and selected matches as a bare word.
        ''' </summary>
        Public Shared Attribute As String = "^[\s]*([\w-]+=[""][^""=<>]*[""]|[\s]*[\w-]+=[""][^\s>]+|[\s]*[\w-]+=[^>\s=""]+[""]*|[\s]*\w+)"

        Public Shared Name_Content As String = "^([\s]*[^<\s>]+[\s]*)[/<>\s]*"

#End Region

#Region "Style Definition Rules"

        Public Shared Attribute_Close_Sequence = "^[\s]*([\;]{1}[\s]*)"

        Public Shared Attribute_List_Delimeter = "^[\s]*([\,\s]{1}[\s]*)"

        Public Shared Attribute_Name = "^[\s]*([^\:{]+[\s]*)"

        Public Shared Attribute_Name_Value_Delimeter = "^[\s]*([\:]{1}[\s]*)"

        ''' <summary>
        ''' A quoted value may hold spaces, so "Times New Roman" is taken whole. An unquoted value
        ''' stops at a space, a semicolon or a closing brace.
        ''' </summary>
        Public Shared Attribute_Value = "^[\s]*(['""]+[^;'""}]+[\s]*['""]+|[^;\s}]+[\s]*)"

        Public Shared Classed_Tag_Name = "^[\s]*([^.\s\{]+\.[^.\s\{]+[\s]*)"

        Public Shared Close_Attribute_Block = "^([\s]*}[\s]*)"

        Public Shared Open_Attribute_Block = "^([\s]*{[\s]*)"

        Public Shared Style_Tag_Name = "^[\s]*([^{\s,]+[\s]*)"

        Public Shared Style_Class_Name = "^[\s]*(\.[^{\s,]+[\s]*)"


#End Region

#Region "Style State Rules"

        ''' <summary>
        ''' Each alternative is anchored at both ends, so the whole value must be one keyword or a
        ''' number with a unit. A bare number such as 12 also matches.
        ''' </summary>
        Public Shared CSSHTMLSizes As String = "^xx-small$|^x-small$|^small$|^medium$|^large$|^x-large$|^xx-large$|^larger$|^smaller$|^[\d\.]+%$|^[\d\.]+pt$|^[\d\.]+em$|^[\d\.]+px$|^[\d\.]+in$|^[\d\.]+cm$|^[\d\.]+mm$|^[\d\.]+pt$|^[\d\.]+pc$|^[\d\.]+$"

        Public Shared CSSHTMLStyleCode As String = "^normal|^italic|^oblique"

        Public Shared CSSHTMLVariant As String = "^small-caps"

        Public Shared CSSHTMLWeight As String = "^normal|^bold|^bolder|^lighter|^100|^200|^300|^400|^500|^600|^700|^800|^900"

        ''' <summary>
        ''' Named colours need only a matching prefix, but the rgb(...) and #hex forms must fill the
        ''' whole value.
        ''' </summary>
        Public Shared CSSHTMLColor As String = "^aqua|^black|^blue|^fuchsia|^gray|^green|^lime|^maroon|^navy|^olive|^orange|^purple|^red|^silver|^teal|^white|^yellow|^rgb\([\d\.]+[^,]*,[\d\.]+[^,]*,[\d\.]+[^,]*\)$|^\#[0-9a-zA-Z]+$"

        Public Shared CSSHTMLAlignment As String = "^left|^right|^center|^justify"

        Public Shared CSSHTMLDecoration As String = "^underline|^overline|^line-through"

        Public Shared CSSHTMLTextTransform As String = "^capitalize|^uppercase|^lowercase"


#End Region


    End Class

End Namespace
