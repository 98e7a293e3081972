' Declares two enumerations with the same members in the same order, one for fonts and one for
' font styles, so their values match name for name. The imports let the rest of the class use
' these members and the region item members without qualifying them.
Imports VSNETcodePrint2008.enFONTS
Imports VSNETcodePrint2008.enSTYLES
Imports VSNETcodePrint2008.enFonts_Region.enFonts_Region_Item
Imports VSNETcodePrint2008.enColors_Region.enColors_Region_Item
Imports VSNETcodePrint2008.enPrint_Region.enPrint_Region_Item
Imports Microsoft.Win32
Imports EnvDTE80
Imports EnvDTE
Imports System.Runtime.InteropServices

''' <summary>Fonts available to VSNETcodePrint.</summary>
<System.Reflection.Obfuscation()> _
Friend Enum enFONTS
    ''' <summary>
    ''' Values start at 1 and each member takes the next integer, so COMMENT is 3 and
    ''' TABLE_OF_CONTENTS is 41. No member has the value 0.
    ''' </summary>
    TEXT = 1
    COLLAPSIBLE_TEXT
    COMMENT
    CSS_PROPERTY_NAME
    CSS_PROPERTY_VALUE
    CSS_SELECTOR
    CSS_STRING_VALUE
    EXCLUDED_CODE
    FUNCTION_BLOCK_START
    HTML_ATTRIBUTE_NAME
    HTML_ATTRIBUTE_VALUE
    HTML_COMMENT
    HTML_ELEMENT_NAME
    HTML_ENTITY
    HTML_OPERATOR
    HTML_SERVER_SIDE_SCRIPT
    HTML_STRING
    HTML_TAG_DELIMITER
    HTML_TAG_TEXT
    IDENTIFIER
    INDICATOR_MARGIN
    KEYWORD
    LINE_NUMBERS
    NUMBER
    [OPERATOR]
    PLAIN_TEXT
    PREPROCESSOR_KEYWORD
    PROJECT_INFORMATION
    READ_ONLY_REGION
    SQL_DML_MARKER
    STALE_CODE
    [STRING]
    USER_KEYWORD
    VISIBLE_WHITESPACE
    WIZARD_CODE
    XML_DOC_COMMENT
    XML_TAG
    CUSTOM_STARTS_NEXT
    OUTLINES
    PAGE_HEADER
    TABLE_OF_CONTENTS
End Enum


''' <summary>
''' Font style attributes.
''' </summary>
<System.Reflection.Obfuscation()> _
Friend Enum enSTYLES
    ''' <summary>
    ''' Numbering matches enFONTS, so enFONTS.KEYWORD and enSTYLES.KEYWORD are both 22.
    ''' </summary>
    TEXT = 1
    COLLAPSIBLE_TEXT
    COMMENT
    CSS_PROPERTY_NAME
    CSS_PROPERTY_VALUE
    CSS_SELECTOR
    CSS_STRING_VALUE
    EXCLUDED_CODE
    FUNCTION_BLOCK_START
    HTML_ATTRIBUTE_NAME
    HTML_ATTRIBUTE_VALUE
    HTML_COMMENT
    HTML_ELEMENT_NAME
    HTML_ENTITY
    HTML_OPERATOR
    HTML_SERVER_SIDE_SCRIPT
    HTML_STRING
    HTML_TAG_DELIMITER
    HTML_TAG_TEXT
    IDENTIFIER
    INDICATOR_MARGIN
    KEYWORD
    LINE_NUMBERS
    NUMBER
    [OPERATOR]
    PLAIN_TEXT
    PREPROCESSOR_KEYWORD
    PROJECT_INFORMATION
    READ_ONLY_REGION
    SQL_DML_MARKER
    STALE_CODE
    [STRING]
    USER_KEYWORD
    VISIBLE_WHITESPACE
    WIZARD_CODE
    XML_DOC_COMMENT
    XML_TAG
    CUSTOM_STARTS_NEXT
    OUTLINES
    PAGE_HEADER
    ''' <summary>
    ''' Adding a member to only one enum would shift the values apart.
    ''' </summary>
    TABLE_OF_CONTENTS
End Enum
