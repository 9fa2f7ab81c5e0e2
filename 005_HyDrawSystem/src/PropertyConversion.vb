''' <summary>
''' A custom type converter for Accessories collection.  This type converter make Accessories
''' override the ToString() method.
''' </summary>
Class AccessoriesColConverter
    Inherits System.ComponentModel.ExpandableObjectConverter
    Private AccessCol As Accessories

    ''' <summary>
    ''' Converts an object type to a specified type. Used to change the display format from the
    ''' expandable object format.
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <param name="culture">Globalization.CultureInfo: The culture to support</param>
    ''' <param name="value">Object: The object being converted</param>
    ''' <param name="destType">Type: The type that is being coverted to</param>
    ''' <returns>Object: The converted object</returns>
    Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
                 ByVal culture As System.Globalization.CultureInfo, _
                 ByVal value As Object, _
                 ByVal destType As System.Type) As Object

        ' The collection row shows blank text, while ExpandableObjectConverter still lets the grid
        ' list its members beneath it.
        If destType Is GetType(System.String) And TypeOf value Is Accessories Then
            AccessCol = CType(value, Accessories)
            Return String.Empty
        Else
            Return MyBase.ConvertTo(context, culture, value, destType)
        End If
    End Function

    ''' <summary>
    ''' Determines if the object can be converted from string data type
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <param name="sourceType">Type: The data type that is the source</param>
    ''' <returns>Boolean: True if convert is possible</returns>
    Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
                 ByVal sourceType As System.Type) As Boolean

        ' Accepting string sources keeps the row's text box editable; ConvertFrom hands the text
        ' back unchanged.
        If sourceType.Equals(GetType(String)) Then
            Return True
        Else
            Return MyBase.CanConvertFrom(context, sourceType)
        End If
    End Function

    ''' <summary>
    ''' Function Converts Object To String
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <param name="culture">Globalization.CultureInfo: The culture to support</param>
    ''' <param name="value">Object: The object being converted</param>
    ''' <returns>Object: The converted object</returns>
    Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
                ByVal culture As System.Globalization.CultureInfo, _
                ByVal value As Object) As Object

        If TypeOf value Is String Then
            Dim s As String = CType(value, String)
            Try
                Return value
            Catch
                Throw New InvalidCastException(CType(value, String))
            End Try
        End If
        ' Non-string input goes to the base converter, which throws for types it cannot handle.
        Return MyBase.ConvertFrom(context, culture, value)
    End Function

    ''' <summary>
    ''' Indicates whether the list of standard values is exhaustive.
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <returns>Boolean: True if the value must come from the list</returns>
    Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        'make standard values only
        Return True
    End Function

    ''' <summary>
    ''' Indicates whether standard values are supported.
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <returns>Boolean: True if standard values are supported</returns>
    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        'return false, a dropdown arrow will not appear
        'return true, a dropdown arrow will appear
        Return False
    End Function

End Class

''' <summary>
''' Shows a Component as its model code in braces. It derives from TypeConverter rather than
''' ExpandableObjectConverter, so GetPropertiesSupported stays False and this converter supplies no
''' child rows.
''' </summary>
Class ComponentConverter
    Inherits System.ComponentModel.TypeConverter
    Private Comp As Component

    ''' <summary>
    ''' Converts an object type to a specified type. Used to change the display format from the
    ''' expandable object format.
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <param name="culture">Globalization.CultureInfo: The culture to support</param>
    ''' <param name="value">Object: The object being converted</param>
    ''' <param name="destType">Type: The type that is being coverted to</param>
    ''' <returns>Object: The converted object</returns>
    Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
            ByVal culture As System.Globalization.CultureInfo, _
            ByVal value As Object, _
            ByVal destType As System.Type) As Object

        If destType Is GetType(System.String) And TypeOf value Is Component Then
            'if destType is string, then return the model code only
            Comp = CType(value, Component)
            ' Checking PropertyExists first means a component without a ModelCode entry shows as
            ' blank instead of being indexed by a missing name.
            If Comp.ModelData.PropertyExists("ModelCode") Then
                If Comp.ModelData("ModelCode").Value <> String.Empty Then
                    ' A model code of "A100" makes the row read "{ A100 }".
                    Return "{ " + Comp.ModelData("ModelCode").Value + " }"
                Else
                    Return String.Empty
                End If
            Else
                Return String.Empty
            End If
        Else
            Return MyBase.ConvertTo(context, culture, value, destType)
        End If
    End Function

    ''' <summary>
    ''' Determines if the object can be converted from string data type
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <param name="sourceType">Type: The data type that is the source</param>
    ''' <returns>Boolean: True if convert is possible</returns>
    Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
                 ByVal sourceType As System.Type) As Boolean

        If sourceType.Equals(GetType(String)) Then
            Return True
        Else
            Return MyBase.CanConvertFrom(context, sourceType)
        End If
    End Function

    ''' <summary>
    ''' Function Converts Object To String
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <param name="culture">Globalization.CultureInfo: The culture to support</param>
    ''' <param name="value">Object: The object being converted</param>
    ''' <returns>Object: The converted object</returns>
    Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
        ' String input is returned unchanged; any other value yields Nothing rather than the base
        ' class's exception.
        If TypeOf value Is String Then
            Dim s As String = CType(value, String)
            Try
                Return value
            Catch
                Return Nothing
            End Try
        End If
        Return Nothing
    End Function

End Class

''' <summary>
''' A custom type converter for Components collection.  This type converter make Components
''' override the ToString() method.
''' </summary>
Class ComponentsColConverter
    Inherits System.ComponentModel.ExpandableObjectConverter
    Private AccessCol As Accessories

    ''' <summary>
    ''' Converts an object type to a specified type. Used to change the display format from the
    ''' expandable object format.
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <param name="culture">Globalization.CultureInfo: The culture to support</param>
    ''' <param name="value">Object: The object being converted</param>
    ''' <param name="destType">Type: The type that is being coverted to</param>
    ''' <returns>Object: The converted object</returns>
    Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
                 ByVal culture As System.Globalization.CultureInfo, _
                 ByVal value As Object, _
                 ByVal destType As System.Type) As Object

        If destType Is GetType(System.String) And TypeOf value Is Components Then
            Return String.Empty
        Else
            Return MyBase.ConvertTo(context, culture, value, destType)
        End If
    End Function

    ''' <summary>
    ''' Determines if the object can be converted from string data type
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <param name="sourceType">Type: The data type that is the source</param>
    ''' <returns>Boolean: True if convert is possible</returns>
    Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
                 ByVal sourceType As System.Type) As Boolean

        If sourceType.Equals(GetType(String)) Then
            Return True
        Else
            Return MyBase.CanConvertFrom(context, sourceType)
        End If
    End Function

End Class

''' <summary>
''' A custom type converter for Accessory.  This type converter make Accessory
''' override the ToString() method.
''' </summary>
Class AccessoryConverter
    Inherits System.ComponentModel.ExpandableObjectConverter
    Private Accssry As Accessory

    ''' <summary>
    ''' Converts an object type to a specified type. Used to change the display format from the
    ''' expandable object format.
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <param name="culture">Globalization.CultureInfo: The culture to support</param>
    ''' <param name="value">Object: The object being converted</param>
    ''' <param name="destType">Type: The type that is being coverted to</param>
    ''' <returns>Object: The converted object</returns>
    Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
                ByVal culture As System.Globalization.CultureInfo, _
                ByVal value As Object, _
                ByVal destType As System.Type) As Object

        If destType Is GetType(System.String) And TypeOf value Is Accessory Then
            'if destType is string, then return the accessory model code only
            Accssry = CType(value, Accessory)
            ' Any exception while reading ModelCode, such as a missing entry, is caught and the
            ' row shows blank.
            Try
                If Accssry.ModelData("ModelCode").Value <> String.Empty Then
                    ' A model code of "V-2" makes the row read "{ V-2 }".
                    Return "{ " + Accssry.ModelData("ModelCode").Value + " }"
                Else
                    Return String.Empty
                End If
            Catch ex As Exception
                Return String.Empty
            End Try
        Else
            Return MyBase.ConvertTo(context, culture, value, destType)
        End If
    End Function

    ''' <summary>
    ''' Determines if the object can be converted from string data type
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <param name="sourceType">Type: The data type that is the source</param>
    ''' <returns>Boolean: True if convert is possible</returns>
    Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
                 ByVal sourceType As System.Type) As Boolean

        If sourceType.Equals(GetType(String)) Then
            Return True
        Else
            Return MyBase.CanConvertFrom(context, sourceType)
        End If
    End Function

    ''' <summary>
    ''' Function Converts Object To String
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <param name="culture">Globalization.CultureInfo: The culture to support</param>
    ''' <param name="value">Object: The object being converted</param>
    ''' <returns>Object: The converted object</returns>
    Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
                ByVal culture As System.Globalization.CultureInfo, _
                ByVal value As Object) As Object

        If TypeOf value Is String Then
            Dim s As String = CType(value, String)
            Try
                Return value
            Catch
                Throw New InvalidCastException(CType(value, String))
            End Try
        End If
        ' Non-string input goes to the expandable base converter, which throws for types it cannot
        ' handle.
        Return MyBase.ConvertFrom(context, culture, value)
    End Function

    ''' <summary>
    ''' Retrieves a list of standard values for the object calling the type converter class.  
    ''' Includes a Boolean parameter that indicates whether the list is exhaustive.
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <returns>Boolean: True if the value must come from the list</returns>
    ''' <remarks>
    ''' This Function enables user to choose from spec drop down list to populate the values.
    ''' </remarks>
    Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        'make standard values only
        Return True
    End Function

    ''' <summary>
    ''' Retrieves a list of standard values for the object calling the type converter class.  
    ''' Includes a Boolean parameter that indicates whether the list is Standard values supported.
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <returns>Boolean: True if standard values are supported</returns>
    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        'return false, a dropdown arrow will not appear
        'return true, a dropdown arrow will appear
        Return False
    End Function

End Class
#Region "Symbol Property Converters"
''' <summary>
''' Shows a MiscComponent as its bare symbol type, with no braces around it.
''' </summary>
Class MiscComponentConverter
    Inherits System.ComponentModel.TypeConverter
    Private MiscComp As MiscComponent

    ''' <summary>
    ''' Comverts an object type to a specified type. Used to change the display format from the
    ''' expandable object format.
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <param name="culture">folobalization.CultureInfo: The culture to support</param>
    ''' <param name="value">Object: The object being converted</param>
    ''' <param name="destType">Type: The type that is being coverted to</param>
    ''' <returns>Object: The converted object</returns>
    Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
            ByVal culture As System.Globalization.CultureInfo, _
            ByVal value As Object, _
            ByVal destType As System.Type) As Object

        If destType Is GetType(System.String) And TypeOf value Is MiscComponent Then
            ' if destType is string, return symbol type to be displayed.
            MiscComp = CType(value, MiscComponent)
            If MiscComp.Symbol.SymbolType.Value <> String.Empty Then
                Return MiscComp.Symbol.SymbolType.Value
            Else
                Return String.Empty
            End If
        Else
            Return MyBase.ConvertTo(context, culture, value, destType)
        End If

    End Function

    ''' <summary>
    ''' Determins if the object can be converted from string data type
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <param name="sourceType">Type: The data type that is the source</param>
    ''' <returns>Boolean: True if convert is possible</returns>
    Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
             ByVal sourceType As System.Type) As Boolean
        ' Every source type is reported as convertible, so the row text stays editable.
        Return True
    End Function

    ''' <summary>
    ''' Function Converts Object To String
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <param name="culture">Globalization.CultureInfo: The culture to support</param>
    ''' <param name="value">Object: The object being converted</param>
    ''' <returns>Object: The converted object</returns>
    Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
            ByVal culture As System.Globalization.CultureInfo, _
            ByVal value As Object) As Object

        If TypeOf value Is String Then
            Dim s As String = CType(value, String)
            Try
                Return value
            Catch
                Return Nothing
            End Try
        End If
        ' Only string input is returned; anything else yields Nothing.
        Return Nothing
    End Function

End Class

''' <summary>
''' A custom type converter for Balloon Type.  This type converter make balloon types
''' selected from drop down list.
''' </summary>
Class BalloonTypeConverter
    Inherits System.ComponentModel.StringConverter


    ''' <summary>
    ''' The list comes from the Symbol being edited, so this converter works only on rows whose
    ''' owner is a Symbol. For any other owner, or a missing BalloonType, the cast or lookup throws
    ''' and Nothing is returned, leaving the list empty.
    ''' </summary>
    Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection

        Try
            ' Get all the attributes, which include the data type.
            Dim pSpec As PropertySpec = CType(context.Instance, Symbol).BalloonType

            ' SelectionList is passed straight into the collection, so the drop-down lists its
            ' entries in their stored order.
            Return New System.ComponentModel.TypeConverter.StandardValuesCollection(pSpec.SelectionList)

        Catch ex As Exception
            Return Nothing
        End Try


    End Function

    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        ' Not exclusive: the list offers suggestions and the user can still type a value outside
        ' it.
        Return False
    End Function

End Class

''' <summary>
''' A custom type converter for Symbol Type.  This type converter make Symbol Types
''' selected from drop down list.
''' </summary>
Class SymbolTypeConverter
    Inherits System.ComponentModel.StringConverter

    ''' <summary>
    ''' Same pattern as BalloonTypeConverter, reading the list from the Symbol's SymbolType spec; a
    ''' non-Symbol owner gives Nothing.
    ''' </summary>
    Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection

        Try
            ' Get all the attributes, which include the data type.
            Dim pSpec As PropertySpec = CType(context.Instance, Symbol).SymbolType

            Return New System.ComponentModel.TypeConverter.StandardValuesCollection(pSpec.SelectionList)

        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        ' Typed symbol types outside the list are allowed.
        Return False
    End Function
End Class

''' <summary>
''' A custom type converter for Physical Connection.  This type converter make Physical Connnection
''' selected from drop down list.
''' </summary>
Class PhysicalConnectionConverter
    Inherits System.ComponentModel.StringConverter

    ''' <summary>
    ''' Same pattern, reading the list from the Symbol's PhysicalConnection spec; a non-Symbol owner
    ''' gives Nothing.
    ''' </summary>
    Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection

        Try
            ' Get all the attributes, which include the data type.
            Dim pSpec As PropertySpec = CType(context.Instance, Symbol).PhysicalConnection

            Return New System.ComponentModel.TypeConverter.StandardValuesCollection(pSpec.SelectionList)

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

    Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        ' Typed connection values outside the list are allowed.
        Return False
    End Function
End Class
#End Region

''' <summary>
''' Shows an Envelope as its Description in braces. Like the other TypeConverter-based classes here,
''' it supplies no child rows.
''' </summary>
Class EnvelopeConverter
    Inherits System.ComponentModel.TypeConverter

    Private varEnvelope As Envelope

    ''' <summary>
    ''' Comverts an object type to a specified type. Used to change the display format from the
    ''' expandable object format.
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <param name="culture">folobalization.CultureInfo: The culture to support</param>
    ''' <param name="value">Object: The object being converted</param>
    ''' <param name="destType">Type: The type that is being coverted to</param>
    ''' <returns>Object: The converted object</returns>
    Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
            ByVal culture As System.Globalization.CultureInfo, _
            ByVal value As Object, _
            ByVal destType As System.Type) As Object

        If destType Is GetType(System.String) And TypeOf value Is Envelope Then
            'if destType is string, then return the envelope description only
            varEnvelope = CType(value, Envelope)
            ' A missing or unreadable Description shows as blank instead of raising an error in
            ' the grid.
            Try
                If varEnvelope.ModelData("Description").Value <> String.Empty Then
                    ' A Description of "Main" makes the row read "{ Main }".
                    Return "{ " + varEnvelope.ModelData("Description").Value + " }"
                Else
                    Return String.Empty
                End If
            Catch ex As Exception
                Return String.Empty
            End Try
        Else
            Return MyBase.ConvertTo(context, culture, value, destType)
        End If
    End Function

    ''' <summary>
    ''' Determines if the object can be converted from string data type
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <param name="sourceType">Type: The data type that is the source</param>
    ''' <returns>Boolean: True if convert is possible</returns>
    Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
                 ByVal sourceType As System.Type) As Boolean

        If sourceType.Equals(GetType(String)) Then
            Return True
        Else
            Return MyBase.CanConvertFrom(context, sourceType)
        End If
    End Function

    ''' <summary>
    ''' Function Converts Object To String
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <param name="culture">Globalization.CultureInfo: The culture to support</param>
    ''' <param name="value">Object: The object being converted</param>
    ''' <returns>Object: The converted object</returns>
    Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object
        If TypeOf value Is String Then
            Dim s As String = CType(value, String)
            Try
                Return value
            Catch
                Return Nothing
            End Try
        End If
        ' Non-string input yields Nothing.
        Return Nothing
    End Function

End Class


''' <summary>
''' A custom type converter for Port.  This type converter make Port
''' override the ToString() method.
''' </summary>
Class PortConverter
    Inherits System.ComponentModel.TypeConverter
    Private varPort As Port

    ''' <summary>
    ''' Comverts an object type to a specified type. Used to change the display format from the
    ''' expandable object format.
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <param name="culture">folobalization.CultureInfo: The culture to support</param>
    ''' <param name="value">Object: The object being converted</param>
    ''' <param name="destType">Type: The type that is being coverted to</param>
    ''' <returns>Object: The converted object</returns>
    Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
            ByVal culture As System.Globalization.CultureInfo, _
            ByVal value As Object, _
            ByVal destType As System.Type) As Object

        If destType Is GetType(System.String) And TypeOf value Is Port Then
            'if destType is string, then return the port description only
            varPort = CType(value, Port)
            ' The explicit Nothing check keeps Value from being read on a missing Description
            ' entry; an empty Description also shows blank.
            If varPort.ModelData("Description") Is Nothing Then
                Return String.Empty
            ElseIf varPort.ModelData("Description").Value <> String.Empty Then
                Return "{ " + varPort.ModelData("Description").Value + " }"
            Else
                Return String.Empty
            End If
        Else
            Return MyBase.ConvertTo(context, culture, value, destType)
        End If
    End Function

    ''' <summary>
    ''' Determines if the object can be converted from string data type
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <param name="sourceType">Type: The data type that is the source</param>
    ''' <returns>Boolean: True if convert is possible</returns>
    Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
                 ByVal sourceType As System.Type) As Boolean

        If sourceType.Equals(GetType(String)) Then
            Return True
        Else
            Return MyBase.CanConvertFrom(context, sourceType)
        End If
    End Function

    ''' <summary>
    ''' Function Converts Object To String
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <param name="culture">folobalization.CultureInfo: The culture to support</param>
    ''' <param name="value">Object: The object being converted</param>
    ''' <returns>Object: The converted object</returns>
    Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
                ByVal culture As System.Globalization.CultureInfo, _
                ByVal value As Object) As Object

        ' String input is returned unchanged; any other value yields Nothing.
        If TypeOf value Is String Then
            Dim s As String = CType(value, String)
            Try
                Return value
            Catch
                Return Nothing
            End Try
        End If
        Return Nothing
    End Function

End Class


''' <summary>
''' A custom type converter for Connection.  This type converter make Connection
''' display its symbol type instead of the expandable object format.
''' </summary>
Class ConnectionConverter
    Inherits System.ComponentModel.TypeConverter

    Private Cont As Connection

    ''' <summary>
    ''' Converts an object type to a specified type. Used to change the display format from the
    ''' expandable object format.
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <param name="culture">folobalization.CultureInfo: The culture to support</param>
    ''' <param name="value">Object: The object being converted</param>
    ''' <param name="destType">Type: The type that is being coverted to</param>
    ''' <returns>Object: The converted object</returns>
    Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
            ByVal culture As System.Globalization.CultureInfo, _
            ByVal value As Object, _
            ByVal destType As System.Type) As Object

        If destType Is GetType(System.String) And TypeOf value Is Connection Then
            'if destType is string, then return the Connection symbol type only
            Cont = CType(value, Connection)
            ' A Connection shows its symbol type inside braces, while MiscComponentConverter shows
            ' the same field without them.
            If Cont.Symbol.SymbolType.Value <> String.Empty Then
                Return "{ " + Cont.Symbol.SymbolType.Value + " }"
            Else
                Return String.Empty
            End If
        Else
            Return MyBase.ConvertTo(context, culture, value, destType)
        End If
    End Function

    ''' <summary>
    ''' Determins if the object can be converted from string data type
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <param name="sourceType">Type: The data type that is the source</param>
    ''' <returns>Boolean: True if convert is possible</returns>
    Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
             ByVal sourceType As System.Type) As Boolean

        ' Every source type is reported as convertible, but ConvertFrom returns Nothing for
        ' anything other than a string.
        Return True
    End Function

    ''' <summary>
    ''' Function Converts Object To String
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <param name="culture">Globalization.CultureInfo: The culture to support</param>
    ''' <param name="value">Object: The object being converted</param>
    ''' <returns>Object: The converted object</returns>
    Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
            ByVal culture As System.Globalization.CultureInfo, _
            ByVal value As Object) As Object

        If TypeOf value Is String Then
            Dim s As String = CType(value, String)
            Try
                Return value
            Catch
                Return Nothing
            End Try
        End If
        Return Nothing
    End Function

End Class

''' <summary>
''' A custom type converter for Property Spec.  This type converter make it
''' selected from drop down list.
''' </summary>
Class PropertySpecConverter
    Inherits System.ComponentModel.TypeConverter

    ''' <summary>
    ''' Comverts an object type to a specified type. Used to change the display format from the
    ''' expandable object format.
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <param name="culture">folobalization.CultureInfo: The culture to support</param>
    ''' <param name="value">Object: The object being converted</param>
    ''' <param name="destType">Type: The type that is being coverted to</param>
    ''' <returns>Object: The converted object</returns>
    Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
            ByVal culture As System.Globalization.CultureInfo, _
            ByVal value As Object, _
            ByVal destType As System.Type) As Object

        ' The row shows the spec's Value text rather than the spec object.
        If destType Is GetType(System.String) And TypeOf value Is PropertySpec Then
            'if destType is string, then return the property value only
            Return (CType(value, PropertySpec)).Value
        Else
            Return MyBase.ConvertTo(context, culture, value, destType)
        End If
    End Function

    ''' <summary>
    ''' Determines if the object can be converted from string data type
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <param name="sourceType">Type: The data type that is the source</param>
    ''' <returns>Boolean: True if convert is possible</returns>
    Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
             ByVal sourceType As System.Type) As Boolean

        Try
            ' A spec marked ValueFromMasterList reports that text cannot be converted, so the grid
            ' treats the row's text as not editable. Every other spec accepts typed text.
            If Not CType(context.Instance, Properties).GetPropertyByName(context.PropertyDescriptor.DisplayName).ValueFromMasterList Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' If the spec cannot be found or read, typed entry stays allowed.
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Function Converts Object To String
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <param name="culture">Globalization.CultureInfo: The culture to support</param>
    ''' <param name="value">Object: The object being converted</param>
    ''' <returns>Object: The converted object</returns>
    Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
                ByVal culture As System.Globalization.CultureInfo, _
                ByVal value As Object) As Object

        ' Checks run in this order: spec lookup, empty text, number type, currency type. Any other
        ' data type, such as text or option, is accepted exactly as typed.
        If TypeOf value Is String Then
            'check if it is a number type
            Dim ps As PropertySpec = Nothing

            Try
                ' The spec is found by the grid row's display name, so a row whose display name
                ' differs from every spec name is never validated.
                ps = CType(context.Instance, Properties).GetPropertyByName(context.PropertyDescriptor.DisplayName)

            Catch ex As Exception
                ' Any failure during the lookup, such as an instance that is not a Properties
                ' collection, lets the text through unchecked rather than blocking the edit.
                Return value
            End Try

            ' A lookup that returns Nothing also lets the text through unchecked.
            If ps Is Nothing Then
                Return value
            ElseIf value = String.Empty Then
                'allow empty string to pass through.  It will be checked for
                'radix necessity in accessories update process
                Return value
            ElseIf ps.Datatype = PropertySpec.EnumDataType.kNumber Then
                'check if the entry is number
                Dim tempValue As Double
                ' Double.TryParse uses the current culture and allows thousands separators, so
                ' under en-US "1,500" parses to 1500 and is accepted, while "12abc" fails and
                ' raises the numeric-value error. Only the parse result is tested; the original
                ' text is what gets returned and stored.
                If Double.TryParse(CType(value, String), tempValue) Then
                    ' Zero and positive numbers pass straight through; only negatives go on to the
                    ' unit check below.
                    If tempValue >= 0 Then
                        Return value
                    Else
                        'it is possible value less than Zero if some user system of unit input is
                        'supplied.  Extract this system of unit from the name
                        Dim nameParts As String() = ps.Name.Split("{"c)
                        Dim unit As String = String.Empty
                        ' With no "{" in the name the array has one element, unit stays empty, and
                        ' every negative value is refused. Only the text between the first "{" and
                        ' the next "}" is used, so a name with two brace groups is checked against
                        ' the first group alone.
                        If nameParts.Length > 1 Then unit = nameParts(1).Split("}"c)(0).Trim.ToLowerInvariant

                        'see if the name contains any temp_unit
                        If Not unit.Equals(String.Empty) AndAlso TempUnits.Contains(unit) Then
                            Return value
                        End If

                        ' Reached for any negative number whose name has no brace unit found in
                        ' TempUnits. The message names the property so the user can tell which
                        ' entry was refused.
                        Throw New ArgumentException("Invalid value. Enter a numeric value greater than zero for " + ps.Name + ".")
                    End If
                Else
                    Throw New ArgumentException("Invalid value. Enter a numeric value for " + ps.Name + ".")
                End If
            ElseIf ps.Datatype = PropertySpec.EnumDataType.kCurrency Then
                'check if the entry is currency
                Try
                    'if the conversion fails, then specified value is a not a currency value and throw an exception.
                    FormatCurrency(value)
                    ' FormatCurrency is called only so that non-numeric text throws. Its formatted
                    ' result is discarded and the raw entry is returned, so "12.5" is stored as
                    ' "12.5" and not as a currency string.
                    Return value
                Catch ex As Exception
                    ' Every failure from FormatCurrency is reported with the same numeric-value
                    ' message used for number specs.
                    Throw New ArgumentException("Invalid value. Enter a numeric value for " + ps.Name + ".")
                End Try
            Else
                'TEXT or OPTION
                Return value
            End If
        End If
        ' Non-string values fall to the base TypeConverter, which throws because it cannot convert
        ' them.
        Return MyBase.ConvertFrom(context, culture, value)
    End Function

    ''' <summary>
    ''' Retrieves a list of standard values for the object calling the type converter class.  
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <returns>StandardValuesCollection: Returns a collection of values that can be stored the in converter</returns>
    ''' <remarks>
    ''' This converter makes it displayed listing from the spec property.  If the SelectionList in spec
    ''' has some values listed, user will be able to choose from these listing values instead of inputing
    ''' value.
    ''' </remarks>
    Public Overrides Function GetStandardValues(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.ComponentModel.TypeConverter.StandardValuesCollection
        Try
            ' Get all the attributes, which include the data type.
            Dim pSpec As PropertySpec = CType(context.Instance, Properties).GetPropertyByName(context.PropertyDescriptor.DisplayName)

            ' The spec's SelectionList becomes the drop-down contents. Whether the arrow appears
            ' and whether the list is binding are decided separately by ShowList and ExclusiveList
            ' below.
            Return New System.ComponentModel.TypeConverter.StandardValuesCollection(pSpec.SelectionList)

        Catch ex As Exception
            ' Any failure, including a missing spec, returns Nothing, so the row gets no list
            ' entries.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Indicates whether standard values are supported.
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <returns>Boolean: True if standard values are supported</returns>
    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Try
            ' ShowList on each spec decides whether this row gets a drop-down arrow.
            Return CType(context.Instance, Properties).GetPropertyByName(context.PropertyDescriptor.DisplayName).ShowList
        Catch ex As Exception
            ' A missing spec gets a plain text box.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Indicates whether the list of standard values is exhaustive.
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <returns>Boolean: True if the value must come from the list</returns>
    ''' <remarks>
    ''' If this function return true, the value must come from the list.
    ''' </remarks>
    Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        'If this function return true, the value must come from the list.
        Try
            ' With ExclusiveList False the list only offers suggestions, and typed text still
            ' reaches ConvertFrom for validation.
            Return CType(context.Instance, Properties).GetPropertyByName(context.PropertyDescriptor.DisplayName).ExclusiveList
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class

''' <summary>
''' A custom type converter for Property Spec.  For AccessoryQty specifically.
''' </summary>
Class AccessoryQtyPropertySpecConverter
    Inherits System.ComponentModel.TypeConverter

    ''' <summary>
    ''' Comverts an object type to a specified type. Used to change the display format from the
    ''' expandable object format.
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <param name="culture">folobalization.CultureInfo: The culture to support</param>
    ''' <param name="value">Object: The object being converted</param>
    ''' <param name="destType">Type: The type that is being coverted to</param>
    ''' <returns>Object: The converted object</returns>
    Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
            ByVal culture As System.Globalization.CultureInfo, _
            ByVal value As Object, _
            ByVal destType As System.Type) As Object

        ' The row shows the quantity's Value rather than the spec object.
        If destType Is GetType(System.String) And TypeOf value Is PropertySpec Then
            'if destType is string, then return the quantity value only
            Return (CType(value, PropertySpec)).Value
        Else
            Return MyBase.ConvertTo(context, culture, value, destType)
        End If
    End Function

    ''' <summary>
    ''' Determines if the object can be converted from string data type
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <param name="sourceType">Type: The data type that is the source</param>
    ''' <returns>Boolean: True if convert is possible</returns>
    Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
             ByVal sourceType As System.Type) As Boolean

        ' Every source type is reported as convertible, so the quantity row is always editable.
        Return True
    End Function

    ''' <summary>
    ''' Function Converts Object To String
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <param name="culture">globalization.cultureinfo: The culture to support</param>
    ''' <param name="value">Object: The object being converted</param>
    ''' <returns>Object: The converted object</returns>
    Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
                ByVal culture As System.Globalization.CultureInfo, _
                ByVal value As Object) As Object

        ' Checks run in this order: spec lookup, empty text, number type, currency type. Text and
        ' option types pass unchecked.
        If TypeOf value Is String Then
            'check if it is a number type
            Dim ps As PropertySpec = Nothing

            Try
                ' Quantity is resolved by late binding on whatever object the grid is editing, so
                ' any instance with a Quantity member works. An instance without one throws here,
                ' and the text is then accepted unchecked.
                ps = context.Instance.Quantity

            Catch ex As Exception
                Return value
            End Try

            If ps Is Nothing Then
                Return value
            ElseIf value = String.Empty Then
                ' Unlike PropertySpecConverter, an empty quantity is refused here, while the empty
                ' string passes there.
                Throw New ArgumentException("Invalid value. Enter a numeric value greater than zero for " + ps.Name + ".")
            ElseIf ps.Datatype = PropertySpec.EnumDataType.kNumber Then
                'check if the entry is number

                Dim tempValue As Double
                If Double.TryParse(CType(value, String), tempValue) Then
                    ' Zero passes this test as well as positive numbers; a negative passes only
                    ' through the unit check below.
                    If tempValue >= 0 Then
                        Return value
                    Else
                        'it is possible value less than Zero if some user system of unit input is
                        'supplied.  Extract this system of unit from the name
                        Dim nameParts As String() = ps.Name.Split("{"c)
                        Dim unit As String = String.Empty
                        ' Same brace parsing as PropertySpecConverter: the text between the first
                        ' "{" and the next "}" is trimmed and lower-cased before the TempUnits
                        ' lookup.
                        If nameParts.Length > 1 Then unit = nameParts(1).Split("}"c)(0).Trim.ToLowerInvariant

                        'see if the name contains any temp_unit
                        If Not unit.Equals(String.Empty) AndAlso TempUnits.Contains(unit) Then
                            Return value
                        End If
                        Throw New ArgumentException("Invalid value. Enter a numeric value greater than zero for " + ps.Name + ".")
                    End If
                Else
                    Throw New ArgumentException("Invalid value. Enter a numeric value for " + ps.Name + ".")
                End If
            ElseIf ps.Datatype = PropertySpec.EnumDataType.kCurrency Then
                'check if the entry is currency
                Try
                    'if the conversion fails, then specified value is a not a currency value and throw an exception.
                    FormatCurrency(value)
                    ' As above, FormatCurrency only tests the text; the raw entry is returned
                    ' unchanged.
                    Return value
                Catch ex As Exception
                    Throw New ArgumentException("Invalid value. Enter a numeric value for " + ps.Name + ".")
                End Try
            Else
                'TEXT or OPTION
                Return value
            End If
        End If
        Return MyBase.ConvertFrom(context, culture, value)
    End Function

End Class

''' <summary>
''' A custom type converter for Properties.  This type converter make Properties
''' display the model code and description.
''' </summary>
Class PropertiesConverter
    Inherits System.ComponentModel.ExpandableObjectConverter
    Private PropertySpecCol As Properties

    ''' <summary>
    ''' Comverts an object type to a specified type. Used to change the display format from the
    ''' expandable object format.
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <param name="culture">folobalization.CultureInfo: The culture to support</param>
    ''' <param name="value">Object: The object being converted</param>
    ''' <param name="destType">Type: The type that is being coverted to</param>
    ''' <returns>Object: The converted object</returns>
    Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
            ByVal culture As System.Globalization.CultureInfo, _
            ByVal value As Object, _
            ByVal destType As System.Type) As Object

        If destType Is GetType(System.String) And TypeOf value Is Properties Then
            'if destType is string, then return the model code and description only
            PropertySpecCol = CType(value, Properties)
            ' An empty collection shows as blank. A non-empty one is indexed by "ModelCode" and
            ' "Description" directly, so both entries must exist in any collection that has items.
            If PropertySpecCol.Count > 0 Then
                ' No spaces are placed inside the braces: ModelCode "P10" and Description "Pump"
                ' give "{P10, Pump}", unlike the "{ X }" form used by the other converters here.
                Return "{" + _
                    PropertySpecCol("ModelCode").Value + ", " + _
                    PropertySpecCol("Description").Value + "}"
            Else
                Return String.Empty
            End If
        Else
            Return MyBase.ConvertTo(context, culture, value, destType)
        End If
    End Function

    ''' <summary>
    ''' Determines if the object can be converted from string data type
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <param name="sourceType">Type: The data type that is the source</param>
    ''' <returns>Boolean: True if convert is possible</returns>
    Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
                 ByVal sourceType As System.Type) As Boolean

        ' Accepting string sources keeps the summary row's text box editable.
        If sourceType.Equals(GetType(String)) Then
            Return True
        Else
            Return MyBase.CanConvertFrom(context, sourceType)
        End If
    End Function

    ''' <summary>
    ''' Function Converts Object To String
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <param name="culture">Globalization.CultureInfo: The culture to support</param>
    ''' <param name="value">Object: The object being converted</param>
    ''' <returns>Object: The converted object</returns>
    Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As System.Globalization.CultureInfo, ByVal value As Object) As Object

        If TypeOf value Is String Then
            ' Typed text is handed back unchanged; the members are edited through the expandable
            ' child rows.
            Return value
        End If

        Return MyBase.ConvertFrom(context, culture, value)
    End Function

End Class

#Region "DisplayProperties Converter Classes"
''' <summary>
''' A custom type converter for DisplayProperty.  This type converter make DisplayProperties
''' selected from drop down list.
''' </summary>
Class DisplayPropertySpecConverter
    Inherits System.ComponentModel.TypeConverter


    Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
            ByVal culture As System.Globalization.CultureInfo, _
            ByVal value As Object, _
            ByVal destType As System.Type) As Object

        ' The row text is the spec's Visible setting rather than the object's type name.
        If destType Is GetType(System.String) And TypeOf value Is DisplayPropertySpec Then
            'if destType is string, then return the visible setting only
            Return (CType(value, DisplayPropertySpec)).Visible
        Else
            Return MyBase.ConvertTo(context, culture, value, destType)
        End If
    End Function

    Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
                 ByVal sourceType As System.Type) As Boolean

        ' Every source type is reported as convertible, so the row stays editable; string input is
        ' returned unchanged.
        Return True
    End Function

    Public Overrides Function ConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
                ByVal culture As System.Globalization.CultureInfo, _
                ByVal value As Object) As Object

        If TypeOf value Is String Then
            Dim s As String = CType(value, String)
            Try
                Return value
            Catch
                Throw New InvalidCastException(CType(value, String))
            End Try
        End If
        Return MyBase.ConvertFrom(context, culture, value)
    End Function

    Public Overrides Function GetStandardValuesSupported(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' The list is not binding, so typed values are allowed.
    ''' </summary>
    Public Overrides Function GetStandardValuesExclusive(ByVal context As System.ComponentModel.ITypeDescriptorContext) As Boolean
        Return False
    End Function

End Class

''' <summary>
''' A custom type converter for Display Properties.  This type converter make Display Properties
''' display an empty string instead of the expandable object format.
''' </summary>
Class DisplayPropertiesColConverter
    Inherits System.ComponentModel.ExpandableObjectConverter
    Private DispPropCol As DisplayProperties

    Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
            ByVal culture As System.Globalization.CultureInfo, _
            ByVal value As Object, _
            ByVal destType As System.Type) As Object

        ' Blank row text, with the members still listed as child rows by the expandable base
        ' class.
        If destType Is GetType(System.String) And TypeOf value Is DisplayProperties Then
            DispPropCol = CType(value, DisplayProperties)
            Return String.Empty

        Else
            Return MyBase.ConvertTo(context, culture, value, destType)
        End If
    End Function

    Public Overrides Function CanConvertFrom(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
                 ByVal sourceType As System.Type) As Boolean

        ' Returning False for every source type makes the collection row's text read-only; edits
        ' go through its child rows.
        Return False
    End Function

End Class
#End Region

''' <summary>
''' A custom type converter for Orifices Collection.  This type converter make Orifices
''' override the ToString() method.
''' </summary>
Class OrificesColConverter
    Inherits System.ComponentModel.TypeConverter
    Private OrificesCol As Orifices

    ''' <summary>
    ''' Converts an object type to a specified type. Used to change the display format from the
    ''' expandable object format.
    ''' </summary>
    ''' <param name="context">ITypeDescriptorContext: The interface that is being implemented to the object</param>
    ''' <param name="culture">folobalization.CultureInfo: The culture to support</param>
    ''' <param name="value">Object: The object being converted</param>
    ''' <param name="destType">Type: The type that is being coverted to</param>
    ''' <returns>Object: The converted object</returns>
    Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, _
                 ByVal culture As System.Globalization.CultureInfo, _
                 ByVal value As Object, _
                 ByVal destType As System.Type) As Object

        ' Blank row text. Because this class derives from TypeConverter, GetPropertiesSupported
        ' stays False and it supplies no child rows for the collection.
        If destType Is GetType(System.String) And TypeOf value Is Orifices Then
            OrificesCol = CType(value, Orifices)
            Return String.Empty

        Else
            Return MyBase.ConvertTo(context, culture, value, destType)
        End If

    End Function
End Class
