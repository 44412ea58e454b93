Imports System.Text
Imports System.Xml
Imports System.Xml.XPath
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Globalization

''' --- CLASS clsXML ---------------------------------------------------------------
<ComClass()> _
<ComVisible(True)> _
Public Class clsXML

#Region "Base Class Methods"

#Region "Instantiation Methods"

        ''' --- CreateXmlDocWithRootNode ----------------------------------
    ''' <summary>
    ''' Creates a new XmlDocument object, appends an XML declaration and a root node to it.
    ''' </summary>
    ''' <param name="strXMLVersion">XML document's version to be used in the XML
    ''' declaration if a new XmlDeclaration node is added.</param>
    ''' <param name="strEncodingName">XML document's character encoding used in the XML 
    ''' declaration if a new XmlDeclaration node is added.</param>
    ''' <param name="strRootName">Name to assign to the root node if a root node
    ''' is added.</param>
    ''' <param name="strStandAlone">"yes" or "no", "" or Nothing.
    ''' Any other value causes the attribute to be omitted from the 
    ''' XmlDeclaration node. "yes" means the document does not require an external
    ''' DTD to be processed correctly.</param>
    ''' <returns>XmlDocument with XML declaration and root node.</returns>
    ''' <remarks>Works as follows:<br></br>
    ''' 1) Creates a new XmlDocument object.<br></br>
    ''' 2) Creates and sets properties of an XmlDeclarationNode and appends
    '''    it to the top level of the document.<br></br>
    ''' 3) If no element name is passed in, creates and appends an XmlElement 
    '''    named "root" or a name passed in strRootName to the top level of the
    '''    document. </remarks>
    <ComVisible(False)> _
    Public Shared Function CreateXmlDocWithRootNode(Optional _
                                ByVal strXMLVersion As String = "1.0", _
                                Optional ByVal strEncodingName As String = "utf-8", _
                                Optional ByVal strRootName As String = "root", _
                                Optional ByVal strStandAlone As String = Nothing) As XmlDocument

        '**************************************************************
        'CreateXmlDocWithRootNode:  Creates a new XmlDocument object,
        '                           appends an XML declaration and a root
        '                           node to it.  Returns the object.
        'Arguments:
        '           strXMLVersion   XML document's version to be used in 
        '                           the XML declaration if a new XmlDeclaration
        '                           node is added.
        '           strEncodingName XML document's character encoding used
        '                           in the XML declaration if a new
        '                           XmlDeclaration node is added.
        '           strRootName     Name to assign to the root node if a root
        '                           node is added.
        '           strStandAlone   "yes" or "no", "" or Nothing. Any other
        '                           value causes the attribute to be omitted
        '                           from the XmlDeclaration node. "yes"
        '                           means the document does not require 
        '                           an external DTD to be processed correctly.
        '
        'Returns:                   XmlDocument with XML declaration and
        '                           root node.
        'Logic:     1) Create a new XmlDocument object.
        '           2) Create and set properties of an XmlDeclarationNode
        '              and append to the top level of the document.
        '           3) If no element name is passed in, create and append 
        '              an XmlElement named "root" or strRootName to the 
        '              top level of the document. 
        '**************************************************************

        Dim objXmlDoc As New XmlDocument
        Dim nroot As XmlElement
        Dim DeclParent As XmlDeclaration

   

        Try
            ' The declaration starts with no encoding or standalone attribute. Each is added below
            ' only when given, so an empty encoding name leaves that attribute out.
            ' CreateXmlDeclaration throws for a version other than "1.0", and the Catch then
            ' returns Nothing.
            DeclParent = objXmlDoc.CreateXmlDeclaration(strXMLVersion, Nothing, Nothing)
            If strEncodingName.Length > 0 Then
                DeclParent.Encoding = strEncodingName
            End If
            If Not strStandAlone Is Nothing Then
                ' Compared in lower case, so "YES" or "No" are accepted and written as "yes" or
                ' "no". Any other value leaves the attribute out.
                If strStandAlone.ToLower = "yes" Or strStandAlone.ToLower = "no" Then
                    DeclParent.Standalone = strStandAlone.ToLower
                End If
            End If
            ' The declaration must be the first node of the document, so it is appended before the
            ' root element. Appending it after the root throws.
            objXmlDoc.AppendChild(DeclParent)

            ' The root name is passed to CreateElement unchanged, so it must already be a valid
            ' XML name. An invalid name throws, and the method returns Nothing.
            nroot = objXmlDoc.CreateElement(strRootName)
            objXmlDoc.AppendChild(nroot)

            Return (objXmlDoc)

        Catch ex As Exception
            ' Errors are shown through clsErrHandler and reach the caller only as a Nothing
            ' result, so callers must test for it.
            clsErrHandler.DisplayError(ex)
            Return Nothing
        End Try
    End Function

    ''' --- CreateXmlElementWithValue -----------------------------------
    ''' <summary>
    ''' Creates a new XmlElement within an XmlDocument object, assigns name and value,
    ''' optionally appends it under a node, optionally inserts it before or after
    ''' another specified node.
    ''' </summary>
    ''' <param name="xmlDoc">Document in which the new XmlElement is to be created.</param>
    ''' <param name="strElementName">Name to assign to the element being created.</param>
    ''' <param name="strValue">Value to assign to the element's InnerText</param>
    ''' <param name="nAppendToNode">Optional XmlElement node in the document under
    ''' which to add the new node.</param>
    ''' <param name="nInsertBeforeNode">Optional XmlElement node which the new node
    ''' is to precede in its parent's collection of child nodes.</param>
    ''' <param name="nInsertAfterNode">Optional XmlElement node which the new node
    ''' is to follow in its parent's collection of child nodes.</param>
    ''' <param name="strNamespaceURI">Optional namespace with which the
    ''' element is to be associated.</param>
    ''' <returns>XmlElement or [Nothing] if an error occurs.</returns>
    ''' <remarks>Only one of the three optional node arguments should be passed in
    ''' a given call.</remarks>
    <ComVisible(False)> _
    Public Shared Function CreateXmlElementWithValue(ByRef xmlDoc As XmlDocument, _
                        ByVal strElementName As String, _
                        Optional ByVal strValue As String = "", _
                        Optional ByRef nAppendToNode As XmlElement = Nothing, _
                        Optional ByRef nInsertBeforeNode As XmlElement = Nothing, _
                        Optional ByRef nInsertAfterNode As XmlElement = Nothing, _
                        Optional ByVal strNamespaceURI As String = "") _
                        As XmlElement

        Dim NewNode As XmlElement

        Try
            ' An empty URI selects the overload without a namespace, so the element gets no
            ' namespace of its own.
            If strNamespaceURI.Length = 0 Then
                NewNode = xmlDoc.CreateElement(strElementName)
            Else
                NewNode = xmlDoc.CreateElement(strElementName, strNamespaceURI)
            End If

            ' Nothing or an empty value leaves the element with no text child.
            If Not String.IsNullOrEmpty(strValue) Then
                NewNode.InnerText = strValue
            End If

            ' The three placement steps run in this order, and each one moves the node if it is
            ' already in the tree. When more than one reference node is given, the last step wins:
            ' insert-after over insert-before over append. With none given, the element is created
            ' but left detached for the caller to place.
            If Not nAppendToNode Is Nothing Then
                nAppendToNode.AppendChild(NewNode)
            End If

            If Not nInsertBeforeNode Is Nothing Then
                ' The reference node must have a parent in the same document as xmlDoc. Otherwise
                ' the insert throws and Nothing is returned.
                nInsertBeforeNode.ParentNode.InsertBefore(NewNode, nInsertBeforeNode)
            End If

            If Not nInsertAfterNode Is Nothing Then
                nInsertAfterNode.ParentNode.InsertAfter(NewNode, nInsertAfterNode)
            End If

            Return (NewNode)

        Catch ex As Exception
            clsErrHandler.DisplayError(ex)
            Return Nothing
        End Try

    End Function

    ''' --- CreateXmlCommentWithValue -------------------------------------------
    ''' <summary>
    ''' Creates a new XmlComment within an XmlDocument object, assigns value,
    ''' optionally appends it under a node, optionally inserts it before or after
    ''' another specified node.
    ''' </summary>
    ''' <param name="xmlDoc">Document in which the new node is to be created.</param>
    ''' <param name="strValue">String to assign as the comment.</param>
    ''' <param name="nAppendToNode">Optional XmlElement node in the document under
    ''' which to add the new node.</param>
    ''' <param name="nInsertBeforeNode">Optional XmlElement node which the new node
    ''' is to precede in its parent's collection of child nodes.</param>
    ''' <param name="nInsertAfterNode">Optional XmlElement node which the new node
    ''' is to follow in its parent's collection of child nodes.</param>
    ''' <returns>XmlComment or [Nothing] if an error occurs.</returns>
    ''' <remarks>Only zero (the default) or one of the three optional node arguments  
    ''' should be passed in a given call.</remarks>
    <ComVisible(False)> _
    Public Shared Function CreateXmlCommentWithValue(ByRef xmlDoc As XmlDocument, _
            Optional ByVal strValue As String = "", _
            Optional ByRef nAppendToNode As XmlElement = Nothing, _
            Optional ByRef nInsertBeforeNode As XmlElement = Nothing, _
            Optional ByRef nInsertAfterNode As XmlElement = Nothing) _
            As XmlComment

        Dim NewNode As XmlComment

        Try
            ' The text is stored as given, so the empty default gives an empty comment node.
            NewNode = xmlDoc.CreateComment(strValue)

            ' Placement follows the same order as CreateXmlElementWithValue. A later step moves
            ' the node, so insert-after wins over insert-before and append. With no reference
            ' node, the comment stays detached.
            If Not nAppendToNode Is Nothing Then
                nAppendToNode.AppendChild(NewNode)
            End If

            If Not nInsertBeforeNode Is Nothing Then
                nInsertBeforeNode.ParentNode.InsertBefore(NewNode, nInsertBeforeNode)
            End If

            If Not nInsertAfterNode Is Nothing Then
                nInsertAfterNode.ParentNode.InsertAfter(NewNode, nInsertAfterNode)
            End If

            Return (NewNode)

        Catch ex As Exception
            clsErrHandler.DisplayError(ex)
            Return Nothing
        End Try


    End Function

    ''' --- CreateXmlAttributeWithValue ---------------------------------
    ''' <summary>
    ''' Creates a new XmlAttribute with a given name and value, and optionally
    ''' adds it to the attributes collection of a given node.
    '''
    ''' </summary>
    ''' <param name="xmlDoc">Document in which the new XmlAttribute is to be created.</param>
    ''' <param name="strAttributeName">Name to assign to the XmlAttribute.</param>
    ''' <param name="strValue">Value to assign to the XmlAttribute.</param>
    ''' <param name="nAppendToNode">Optional XmlElement node in the document to
    ''' whose attributes collection the new XmlAttribute is to be added.</param>
    ''' <param name="strNamespaceURI">Optional namespace with which to associate
    ''' the custom attribute.</param>
    ''' <returns>XmlAttribute or [Nothing] if an error occurs.</returns>
    ''' <remarks>If strNamespaceURI is not passed, or is passed as an empty string,
    ''' the method's effect is identical to calling the xmlDoc's CreateAttribute
    ''' method--the new attribute will be created without a namespace.</remarks>
    <ComVisible(False)> _
    Public Shared Function CreateXmlAttributeWithValue(ByRef xmlDoc As XmlDocument, _
                                 ByVal strAttributeName As String, _
                                 Optional ByVal strValue As String = "", _
                                 Optional ByRef nAppendToNode As XmlElement = Nothing, _
                                 Optional ByVal strNamespaceURI As String = "") _
                                  As XmlAttribute

        Dim NewNode As XmlAttribute

        Try
            ' An empty URI creates the attribute without a namespace.
            If strNamespaceURI.Length = 0 Then
                NewNode = xmlDoc.CreateAttribute(strAttributeName)
            Else
                NewNode = xmlDoc.CreateAttribute(strAttributeName, strNamespaceURI)
            End If

            ' On an attribute, InnerText sets its value. Nothing or an empty value leaves the
            ' value empty.
            If Not String.IsNullOrEmpty(strValue) Then
                NewNode.InnerText = strValue
            End If

            ' If the element already has an attribute of the same name, Append removes it and adds
            ' this one at the end. The call therefore replaces the attribute rather than
            ' duplicating it.
            If Not nAppendToNode Is Nothing Then
                nAppendToNode.Attributes.Append(NewNode)
            End If

            Return (NewNode)

        Catch ex As Exception
            clsErrHandler.DisplayError(ex)
            Return Nothing
        End Try

    End Function

    ''' --- LoadXmlStrAsXmlDocWithXmlDecl -------------------------------
    ''' <summary>
    ''' Loads an XML string into a new XmlDocument, adding an XML declaration
    ''' if the string does not start with one.
    ''' </summary>
    ''' <param name="strXml">XML string to load. If empty, a document holding
    ''' only an XML declaration is returned.</param>
    ''' <param name="strDeclVersion">Version for a new XmlDeclaration node.</param>
    ''' <param name="strDeclEncoding">Encoding for a new XmlDeclaration node.</param>
    ''' <param name="strStandAlone">Standalone value for a new XmlDeclaration node.</param>
    ''' <param name="Ret_RootNode">Returns the document element, or [Nothing]
    ''' if the string is empty.</param>
    ''' <returns>XmlDocument or [Nothing] if an error occurs.</returns>
    <ComVisible(False)> _
    Public Shared Function LoadXmlStrAsXmlDocWithXmlDecl(ByVal strXml As String, _
                        Optional ByVal strDeclVersion As String = "1.0", _
                        Optional ByVal strDeclEncoding As String = "utf-8", _
                        Optional ByVal strStandAlone As String = Nothing, _
                        Optional ByRef Ret_RootNode As XmlElement = Nothing) _
                        As XmlDocument

        Dim xmlDoc As New XmlDocument
        Dim DeclParent As XmlDeclaration

        Try
            ' An empty string gives a document with only a declaration and no root element.
            ' Ret_RootNode is Nothing, so callers must add a root before selecting nodes or
            ' saving.
            If strXml.Length = 0 Then
                DeclParent = xmlDoc.CreateXmlDeclaration(strDeclVersion, strDeclEncoding, strStandAlone)
                xmlDoc.AppendChild(DeclParent)
                Ret_RootNode = Nothing
                Return (xmlDoc)
            End If

            ' Set before LoadXml so that whitespace in the input, including indents between
            ' elements, is kept as loaded. UnformatXml relies on the opposite default to drop it.
            xmlDoc.PreserveWhitespace = True
            xmlDoc.LoadXml(strXml)

            Dim blnAddDecl As Boolean
            ' A declaration already in the string is kept with its own version, encoding and
            ' standalone. The three declaration arguments apply only when a declaration is added.
            If xmlDoc.HasChildNodes Then
                If xmlDoc.FirstChild.NodeType = XmlNodeType.XmlDeclaration Then
                    blnAddDecl = False
                Else
                    blnAddDecl = True
                End If
            Else
                blnAddDecl = True
            End If

            If blnAddDecl Then
                ' CreateXmlDeclaration throws for a version other than "1.0", or for a standalone
                ' other than "yes", "no", empty or Nothing. The Catch then returns Nothing.
                DeclParent = xmlDoc.CreateXmlDeclaration(strDeclVersion, strDeclEncoding, strStandAlone)
                ' The new declaration is placed as the first node, before any comment or
                ' whitespace that precedes the document element.
                xmlDoc.PrependChild(DeclParent)
            End If

            Ret_RootNode = xmlDoc.DocumentElement
            Return (xmlDoc)

        Catch ex As Exception
            ' Malformed XML also ends here. Nothing is returned, and Ret_RootNode keeps whatever
            ' value the caller passed in.
            clsErrHandler.DisplayError(ex)
            Return Nothing
        End Try

    End Function

#End Region

#Region "Element Value Methods"

    ''' --- GetChildElementInnerTextValue -------------------------------
    ''' <summary>
    ''' Returns the InnerText of a child element, selected by XPath, converted
    ''' to a given data type.
    ''' </summary>
    ''' <param name="nParentElement">Element under which to search.</param>
    ''' <param name="strXPathToChildElement">XPath to the child element.</param>
    ''' <param name="intRetAsDataTypeCode">Data type to convert the value to.</param>
    ''' <param name="objFormatProvider">Format provider for the conversion;
    ''' the invariant culture if not passed.</param>
    ''' <param name="objRetIfChildElementMissing">Returned if the child element is missing.</param>
    ''' <param name="objRetIfInnerTextNullStr">Returned if the InnerText is empty.</param>
    ''' <param name="strDBNullKeyString">InnerText that stands for DBNull.</param>
    ''' <param name="blnRet_ElementWasMissing">Returns True if the child element is missing.</param>
    ''' <param name="NameSpaceMgr">Optional namespace manager for the XPath.</param>
    ''' <param name="objRetOnError">Returned if an error occurs.</param>
    ''' <returns>The converted value, DBNull.Value or one of the given defaults.</returns>
    <ComVisible(False)> _
    Public Shared Function GetChildElementInnerTextValue(ByRef nParentElement As XmlElement, _
                        ByVal strXPathToChildElement As String, _
                        Optional ByVal intRetAsDataTypeCode As TypeCode = TypeCode.String, _
                        Optional ByVal objFormatProvider As IFormatProvider = Nothing, _
                        Optional ByVal objRetIfChildElementMissing As Object = Nothing, _
                        Optional ByVal objRetIfInnerTextNullStr As Object = "", _
                        Optional ByVal strDBNullKeyString As String = "$NULL$", _
                        Optional ByRef blnRet_ElementWasMissing As Boolean = False, _
                        Optional ByRef NameSpaceMgr As XmlNamespaceManager = Nothing, _
                        Optional ByVal objRetOnError As Object = "$ERROR$") _
                        As Object

        Dim objRet As Object = Nothing
        Dim nChild As XmlElement
        Dim strInnerText As String = ""

        Try
            ' The XPath is evaluated relative to nParentElement, and SelectSingleNode returns the
            ' first match in document order. Prefixed names in the XPath need NameSpaceMgr.
            If NameSpaceMgr Is Nothing Then
                ' The cast throws if the XPath selects an attribute or text node rather than an
                ' element, which leads to objRetOnError.
                nChild = CType(nParentElement.SelectSingleNode(strXPathToChildElement), XmlElement)
            Else
                nChild = CType(nParentElement.SelectSingleNode(strXPathToChildElement, NameSpaceMgr), XmlElement)
            End If

            ' A missing element is not treated as an error. No message is shown, and
            ' objRetIfChildElementMissing, Nothing by default, is returned.
            If nChild Is Nothing Then
                blnRet_ElementWasMissing = True
                Return (objRetIfChildElementMissing)
            End If

            blnRet_ElementWasMissing = False
            strInnerText = nChild.InnerText

            ' The DBNull key is tested before the empty check and the type, so "$NULL$" gives
            ' DBNull.Value for any requested type. The comparison is ordinal and case-sensitive,
            ' so "$null$" is treated as ordinary text.
            If strInnerText.Equals(strDBNullKeyString) Then
                objRet = DBNull.Value
            ElseIf strInnerText.Length = 0 Then
                ' Empty text returns the given default without conversion. A numeric request
                ' therefore still gets "" unless the caller passes another default.
                objRet = objRetIfInnerTextNullStr
            ElseIf intRetAsDataTypeCode = TypeCode.String Then
                objRet = strInnerText
            Else
                ' The invariant culture is the default so that numbers and dates read the same on
                ' any machine. For example, "1.5" converts to Double 1.5 whatever the regional
                ' settings. This matches the default in SetChildElementInnerTextValue, so written
                ' values read back.
                If objFormatProvider Is Nothing Then
                    objFormatProvider = CultureInfo.InvariantCulture
                End If
                ' Text that does not parse as the requested type, for example "abc" as Int32,
                ' throws here. The error is shown, and objRetOnError, "$ERROR$" by default, is
                ' returned instead of a value.
                objRet = Convert.ChangeType(strInnerText, intRetAsDataTypeCode, objFormatProvider)
            End If

            Return (objRet)

        Catch ex As Exception
            clsErrHandler.DisplayError(ex)
            Return (objRetOnError)
        End Try

    End Function

    ''' --- SetChildElementInnerTextValue -------------------------------
    ''' <summary>
    ''' Sets the InnerText of a child element, selected by XPath, to a given value.
    ''' </summary>
    ''' <param name="nParentElement">Element under which to search.</param>
    ''' <param name="strXPathToChildElement">XPath to the child element.</param>
    ''' <param name="objValue">Value to write; enums are written as their number,
    ''' DBNull.Value as strDBNullKeyString.</param>
    ''' <param name="intDataTypeCode">Data type of the value.</param>
    ''' <param name="objFormatProvider">Format provider for the conversion;
    ''' the invariant culture if not passed.</param>
    ''' <param name="strDBNullKeyString">InnerText that stands for DBNull.</param>
    ''' <param name="blnRet_ElementWasMissing">Returns True if the child element is missing.</param>
    ''' <param name="NameSpaceMgr">Optional namespace manager for the XPath.</param>
    ''' <returns>True if the value was set, False otherwise.</returns>
    <ComVisible(False)> _
    Public Shared Function SetChildElementInnerTextValue(ByRef nParentElement As XmlElement, _
                        ByVal strXPathToChildElement As String, _
                        ByVal objValue As Object, _
                        ByVal intDataTypeCode As TypeCode, _
                        Optional ByVal objFormatProvider As IFormatProvider = Nothing, _
                        Optional ByVal strDBNullKeyString As String = "$NULL$", _
                        Optional ByRef blnRet_ElementWasMissing As Boolean = False, _
                        Optional ByRef NameSpaceMgr As XmlNamespaceManager = Nothing) _
                        As Boolean

        Dim nChild As XmlElement
        Dim strValue As String = ""

        Try
            If NameSpaceMgr Is Nothing Then
                nChild = CType(nParentElement.SelectSingleNode(strXPathToChildElement), XmlElement)
            Else
                nChild = CType(nParentElement.SelectSingleNode(strXPathToChildElement, NameSpaceMgr), XmlElement)
            End If

            ' The element is never created here. A missing child leaves the document unchanged and
            ' returns False without showing an error.
            If nChild Is Nothing Then
                blnRet_ElementWasMissing = True
                Return (False)
            End If

            blnRet_ElementWasMissing = False

            ' DBNull is written as the key string, so GetChildElementInnerTextValue reads it back
            ' as DBNull.Value when both calls use the same key.
            If objValue Is DBNull.Value Then
                strValue = strDBNullKeyString
            Else
                If objFormatProvider Is Nothing Then
                    objFormatProvider = CultureInfo.InvariantCulture
                End If
                ' Enums are stored as their Int32 number, for example DayOfWeek.Friday as "5", and
                ' read back with TypeCode.Int32. An enum value outside the Int32 range overflows,
                ' and the method returns False.
                strValue = Convert.ToString(If(objValue.GetType.IsEnum, Convert.ToInt32(objValue), objValue), objFormatProvider)
            End If

            ' Setting InnerText replaces every child node of the element, including nested
            ' elements, with a single text node.
            nChild.InnerText = strValue
            Return (True)

        Catch ex As Exception
            clsErrHandler.DisplayError(ex)
            Return (False)
        End Try

    End Function

    ''' --- TrimFldNameToValidXMLElementName ----------------------------
    ''' <summary>
    ''' Replaces the characters of a field name that match a pattern, by default
    ''' all non-word characters, to make it a valid XML element name.
    ''' </summary>
    ''' <param name="strNameIn">Field name to be trimmed.</param>
    ''' <param name="strPattern">Regular expression of the characters to replace.</param>
    ''' <param name="strReplacementChar">Replacement for each match.</param>
    ''' <returns>The trimmed name.</returns>
    <ComVisible(False)> _
    Public Shared Function TrimFldNameToValidXMLElementName(ByVal strNameIn As String, _
                        Optional ByVal strPattern As String = "[\W]", _
                        Optional ByVal strReplacementChar As String = "_") As String

        Dim strRet As String = strNameIn
        ' The pattern is compiled on each call, and this method has no Try. An invalid pattern
        ' therefore throws to the caller instead of being shown through clsErrHandler.
        Dim objRegex As New Regex(strPattern)

        ' Each matching character is replaced separately, so "Order Date#" becomes "Order_Date_".
        ' A one-character replacement keeps the length unchanged. \W treats letters and digits of
        ' any script as word characters and keeps them.
        strRet = objRegex.Replace(strNameIn, strReplacementChar)
        Return (strRet)

    End Function

#End Region

#Region "Formatting Methods"

    ''' --- UnformatXml -------------------------------------------------------
    ''' <summary>
    ''' Returns a string input parameter stripped of line feeds, carriage returns and hidden tabs.
    ''' </summary>
    ''' <param name="strXml">String to be cleaned of formatting characters</param>
    ''' <returns>String input parameter stripped of line feeds, carriage returns and hidden tabs.</returns>
    <ComVisible(False)> _
    Public Shared Function UnformatXml(ByVal strXml As String) As String
        Dim xmlDoc As New XmlDocument

        Try
            ' PreserveWhitespace stays False, so LoadXml drops whitespace-only nodes between
            ' elements, and OuterXml writes the rest on one line. For example, "<a>" then a line
            ' break, "  <b>x</b>", a line break and "</a>" comes back as "<a><b>x</b></a>". Line
            ' breaks inside text content are kept. Invalid XML returns Nothing.
            xmlDoc.LoadXml(strXml)
            Return (xmlDoc.OuterXml)
        Catch ex As Exception
            clsErrHandler.DisplayError(ex)
            Return Nothing
        End Try

    End Function

    ''' --- UnformatXmlFile -----------------------------------------------------
    ''' <summary>
    ''' Removes indents and line breaks to make the contents of a given XML file
    ''' more compact for transmisssion or storage, saving the compacted XML to a 
    ''' file specified by path string.
    ''' The existing character set name or a given default name is used to
    ''' encode the output.
    ''' </summary>
    ''' <param name="strFileFullPath">Path to the file to be unformatted</param>
    ''' <param name="strSaveAsFullPath">Path to the file in which to save
    '''the unformatted XML.</param>
    ''' <param name="strEncodingNameIfNotDeclared">Name of the character set to be
    ''' used to encode the output if an XmlDeclaration node is not found in the
    ''' input file.</param>
    ''' <returns>true if the file is successfully unformatted, false otherwise.
    ''' </returns>
    ''' <remarks>
    ''' If [strEncodingIfNotDeclared] is passed in as an argument and the input XML
    ''' declaration does not specify a character set name, then the name passed in as
    ''' an argument is used to encode the output.<br></br>
    ''' If an encoding name is not passed and the XML does not specify a character set,
    ''' then a default of "UTF-8" is used. </remarks>
    <ComVisible(False)> _
    Public Shared Function UnformatXmlFile(ByVal strFileFullPath As String, _
                        Optional ByVal strSaveAsFullPath As String = "", _
                        Optional ByVal strEncodingNameIfNotDeclared As String = "utf-8" _
                        ) As Boolean

        Dim xmlDoc As New XmlDocument
        Dim DeclParent As XmlDeclaration
        Dim strEncoding As String = ""
        Dim objTextFile As clsTextFiles

        Try
            ' A missing input file returns False without showing an error.
            If Not File.Exists(strFileFullPath) Then Return (False)

            ' With no output path, the input file itself is overwritten. Load below reads the
            ' whole file into memory before anything is written.
            If String.IsNullOrEmpty(strSaveAsFullPath) Then
                strSaveAsFullPath = strFileFullPath
            End If

            ' As in UnformatXml, whitespace-only nodes between elements are dropped on load, which
            ' is what compacts the output.
            xmlDoc.Load(strFileFullPath)

            ' Load has succeeded, so FirstChild exists. A declaration without an encoding
            ' attribute gives an empty string, which is handled just below.
            If xmlDoc.FirstChild.NodeType = XmlNodeType.XmlDeclaration Then
                DeclParent = CType(xmlDoc.FirstChild, XmlDeclaration)
                strEncoding = DeclParent.Encoding
            Else
                strEncoding = strEncodingNameIfNotDeclared
            End If

            If String.IsNullOrEmpty(strEncoding) Then
                strEncoding = strEncodingNameIfNotDeclared
            End If

            objTextFile = New clsTextFiles
            ' OuterXml still contains any original declaration. Writing with that declaration's
            ' own encoding name keeps the file consistent with what it declares.
            objTextFile.WriteAllTextToFile(strSaveAsFullPath, xmlDoc.OuterXml, False, strEncoding)

            Return (True)

        Catch ex As Exception
            clsErrHandler.DisplayError(ex)
            Return (False)
        End Try

    End Function

#End Region

#End Region


#Region "COM Methods"

    '''
    ''' COM-compatible method signatures.
    '''

#Region "COM--Instantiation Methods"

    ''' --- TrimFldNameToValidXMLElementNameCOM -------------------------------
    ''' <summary>
    ''' Replaces the characters of a field name that match a pattern, by default
    ''' all non-word characters, to make it a valid XML element name.
    ''' </summary>
    ''' <param name="strNameIn">Field name to be trimmed.</param>
    ''' <param name="strPattern">Regular expression of the characters to replace.</param>
    ''' <param name="strReplacementChar">Replacement for each match.</param>
    ''' <returns>The trimmed name.</returns>
    <ComVisible(True)> _
    Public Function TrimFldNameToValidXMLElementNameCOM(ByVal strNameIn As String, _
                        Optional ByVal strPattern As String = "[\W]", _
                        Optional ByVal strReplacementChar As String = "_") As String

        ' COM clients cannot call Shared members, so these instance methods forward to the shared
        ' versions. Their defaults must be kept in step with those versions.
        Return (clsXML.TrimFldNameToValidXMLElementName(strNameIn, strPattern, strReplacementChar))

    End Function

    ''' --- UnformatXmlCOM ----------------------------------------------------
    ''' <summary>
    ''' Returns a string input parameter stripped of line feeds, carriage returns and hidden tabs.
    ''' </summary>
    ''' <param name="strXml">String to be cleaned of formatting characters</param>
    ''' <returns>String input parameter stripped of line feeds, carriage returns and hidden tabs.</returns>
    <ComVisible(True)> _
    Public Function UnformatXmlCOM(ByVal strXml As String) As String

        ' Like UnformatXml, this returns Nothing for invalid XML after showing the error.
        Return (clsXML.UnformatXml(strXml))

    End Function


    ''' --- UnformatXmlFileCOM -------------------------------------------------------------
    ''' <summary>
    ''' Removes indents and line breaks to make the contents of a given XML file
    ''' more compact for transmisssion or storage, saving the compacted XML to a 
    ''' file specified by path string.
    ''' The existing character set name or utf-8 is used to encode the output.
    ''' </summary>
    ''' <param name="strFileFullPath">Path to the file to be unformatted</param>
    ''' <param name="strSaveAsFullPath">Path to the file in which to save
    '''the unformatted XML.</param>
    ''' <returns>true if the file is successfully unformatted, false otherwise.
    ''' </returns>
    <ComVisible(True)> _
    Public Function UnformatXmlFileCOM(ByVal strFileFullPath As String, _
                                 Optional ByVal strSaveAsFullPath As String = "") As Boolean

        ' The fallback encoding is fixed to "utf-8" because this signature does not expose it.
        Return (clsXML.UnformatXmlFile( _
                    strFileFullPath, strSaveAsFullPath, "utf-8"))

    End Function

#End Region

#End Region

End Class
