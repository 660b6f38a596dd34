' Makes deep copies of objects of type T in one of two ways: by round-tripping them through
' in-memory binary serialization, or by walking their members with reflection. The reflection path
' creates a fresh instance of each object's runtime type. Values that
' ReflectionUtility.IsIntegralType accepts are copied as they are, and everything else is cloned
' recursively, so nested objects and collection items are rebuilt rather than shared. A collection
' is rebuilt only when its type exposes an Add method: list-like ones receive each item, and
' dictionary-like ones receive each key with a cloned value. Every non-integral type reached needs
' a parameterless constructor, since Activator.CreateInstance builds the copies.
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Reflection
Imports System.IO
Imports System.Collections
Namespace DigiIdentidad.OMR.Acuses
Public Class CloneUtility(Of T)

    ''' <summary>
    ''' Public entry for the property-based clone; the untyped result is cast back to T, and a
    ''' Nothing source yields Nothing.
    ''' </summary>
    Public Shared Function CloneUsingReflection(ByVal objSource As T) As T
        Return CType(_CloneUsingReflection(objSource), T)
    End Function


    ''' <summary>
    ''' T and everything reachable from it must be marked Serializable, as BinaryFormatter rejects
    ''' other types; the copy shares no references with the source because it is rebuilt from bytes.
    ''' </summary>
    Public Shared Function CloneUsingSerialization(ByVal obj As T) As T
        Using stream As New MemoryStream()
            Dim formatter As New BinaryFormatter()
            formatter.Serialize(stream, obj)
            ' Rewinds the stream after writing; otherwise Deserialize would start reading at the
            ' end and find no data.
            stream.Position = 0
            Return CType(formatter.Deserialize(stream), T)
        End Using
    End Function


    ''' <summary>
    ''' Follows the same copying rules as _CloneUsingReflection but walks public and private
    ''' instance fields instead of properties, with no NotClonable filter; nested values it meets go
    ''' to the property-based routine, not back into this one.
    ''' </summary>
    Private Shared Function _CloneUsingReflection_WithFields(ByVal sourceObject As Object) As Object
        If sourceObject Is Nothing Then Return Nothing

        If ReflectionUtility.IsIntegralType(sourceObject.GetType) Then Return sourceObject

        Dim clonedObject As Object = Activator.CreateInstance(sourceObject.GetType)

        Dim fields() As FieldInfo = sourceObject.GetType.GetFields(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)

        For Each field As FieldInfo In fields

            Dim fieldType As Type = field.FieldType

            Dim sourceFieldValue As Object = field.GetValue(sourceObject)

            If ReflectionUtility.IsIntegralType(fieldType) Then

                field.SetValue(clonedObject, sourceFieldValue)

            Else

                ' Objects that are not enumerable are cloned recursively; enumerables are handled
                ' below as collections.
                Dim sourceFieldValueAsIEnumerable As IEnumerable = TryCast(sourceFieldValue, IEnumerable)

                If sourceFieldValueAsIEnumerable Is Nothing Then

                    field.SetValue(clonedObject, CloneUtility(Of T)._CloneUsingReflection(sourceFieldValue))

                Else
                    Dim sourceFieldValue_AddMethod As MethodInfo = fieldType.GetMethod("Add", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)

                    ' A collection type without Add cannot be refilled, so the copy keeps a
                    ' reference to the same source collection.
                    If sourceFieldValue_AddMethod Is Nothing Then

                        field.SetValue(clonedObject, sourceFieldValue)

                    Else

                        ' Assigns an empty collection of the declared field type, then reads it
                        ' back to get the instance to fill.
                        field.SetValue(clonedObject, Activator.CreateInstance(field.FieldType))

                        Dim clonedFieldValue As Object = field.GetValue(clonedObject)

                        ' The name prefix matches both the generic and non-generic interfaces,
                        ' e.g. IList and IList`1; lists are tested first, and a collection
                        ' matching neither stays empty.
                        If field.FieldType.GetInterfaces.Any(Function(f) f.Name.StartsWith("IList")) Then

                            For Each sourceFieldSubValue As Object In sourceFieldValueAsIEnumerable

                                If ReflectionUtility.IsIntegralType(sourceFieldSubValue.GetType) Then

                                    sourceFieldValue_AddMethod.Invoke(clonedFieldValue, New Object() {sourceFieldSubValue})

                                Else

                                    sourceFieldValue_AddMethod.Invoke(clonedFieldValue, New Object() {CloneUtility(Of T)._CloneUsingReflection(sourceFieldSubValue)})

                                End If

                            Next

                        ElseIf field.FieldType.GetInterfaces.Any(Function(f) f.Name.StartsWith("IDictionary")) Then


                            For Each keyValuePair As Object In sourceFieldValueAsIEnumerable

                                ' Key and Value are read by reflection so the loop works for
                                ' KeyValuePair entries and DictionaryEntry items alike; keys are
                                ' reused unchanged and only values are cloned.
                                Dim sourceFieldSubValueKey As Object = keyValuePair.GetType.GetProperty("Key", BindingFlags.Instance Or BindingFlags.Public).GetValue(keyValuePair, Nothing)
                                Dim sourceFieldSubValue_Value As Object = keyValuePair.GetType.GetProperty("Value", BindingFlags.Instance Or BindingFlags.Public).GetValue(keyValuePair, Nothing)

                                If ReflectionUtility.IsIntegralType(sourceFieldSubValue_Value.GetType) Then

                                    sourceFieldValue_AddMethod.Invoke(clonedFieldValue, New Object() {sourceFieldSubValueKey, sourceFieldSubValue_Value})

                                Else

                                    sourceFieldValue_AddMethod.Invoke(clonedFieldValue, New Object() {sourceFieldSubValueKey, CloneUtility(Of T)._CloneUsingReflection(sourceFieldSubValue_Value)})

                                End If

                            Next

                        End If
                    End If

                End If

            End If

        Next

        Return clonedObject

    End Function

    ''' <summary>
    ''' Property-based deep clone, used by CloneUsingReflection and by every recursive step.
    ''' Example: a ModeloCasillas Filas list with three rows becomes a new List(Of Fila), and each
    ''' non-integral row is cloned before being added, so the copy holds three new Fila objects.
    ''' </summary>
    Private Shared Function _CloneUsingReflection(ByVal sourceObject As Object) As Object
        If sourceObject Is Nothing Then Return Nothing

        If ReflectionUtility.IsIntegralType(sourceObject.GetType) Then Return sourceObject

        ' The copy uses the runtime type, so a subclass instance held in a base-typed property
        ' stays a subclass.
        Dim clonedObject As Object = Activator.CreateInstance(sourceObject.GetType)

        ' Only writable, non-indexed properties without NotClonable are copied; indexers are
        ' skipped because reading them needs arguments, and skipped properties keep whatever the
        ' new instance's constructor set.
        For Each field As PropertyInfo In sourceObject.GetType.GetProperties(BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).Where(Function(f) f.CanWrite And f.GetIndexParameters().Length = 0 And f.GetCustomAttributes(GetType(NotClonable), True).Count = 0)

            If field.CanWrite Then

                Dim sourceFieldValue As Object = field.GetValue(sourceObject, Nothing)

                Dim fieldType As Type = field.PropertyType

                If ReflectionUtility.IsIntegralType(fieldType) Then

                    field.SetValue(clonedObject, sourceFieldValue, Nothing)

                Else

                    Dim sourceFieldValueAsIEnumerable As IEnumerable = TryCast(sourceFieldValue, IEnumerable)

                    If sourceFieldValueAsIEnumerable Is Nothing Then

                        If field.GetCustomAttributes(GetType(NotClonable), True).FirstOrDefault Is Nothing Then
                            Dim clonedValue As Object = CloneUtility(Of T)._CloneUsingReflection(sourceFieldValue)

                            field.SetValue(clonedObject, clonedValue, Nothing)
                        End If

                    Else

                        Dim sourceFieldValue_AddMethod As MethodInfo = fieldType.GetMethod("Add", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)

                        ' Without Add, the cloned object shares the source collection instance.
                        If sourceFieldValue_AddMethod Is Nothing Then

                            field.SetValue(clonedObject, sourceFieldValue, Nothing)

                        Else

                            ' Instantiates the declared property type, not the runtime type, so it
                            ' must be concrete with a parameterless constructor; the set-then-get
                            ' round trip yields the instance to fill.
                            field.SetValue(clonedObject, Activator.CreateInstance(fieldType), Nothing)

                            Dim clonedFieldValue As Object = field.GetValue(clonedObject, Nothing)

                            If fieldType.GetInterfaces.Any(Function(f) f.Name.StartsWith("IList")) Then

                                For Each sourceFieldSubValue As Object In sourceFieldValueAsIEnumerable

                                    If ReflectionUtility.IsIntegralType(sourceFieldSubValue.GetType) Then

                                        sourceFieldValue_AddMethod.Invoke(clonedFieldValue, New Object() {sourceFieldSubValue})

                                    Else

                                        sourceFieldValue_AddMethod.Invoke(clonedFieldValue, New Object() {CloneUtility(Of T)._CloneUsingReflection(sourceFieldSubValue)})

                                    End If

                                Next

                            ElseIf fieldType.GetInterfaces.Any(Function(f) f.Name.StartsWith("IDictionary")) Then


                                For Each keyValuePair As Object In sourceFieldValueAsIEnumerable

                                    Dim sourceFieldSubValueKey As Object = keyValuePair.GetType.GetProperty("Key", BindingFlags.Instance Or BindingFlags.Public).GetValue(keyValuePair, Nothing)
                                    Dim sourceFieldSubValue_Value As Object = keyValuePair.GetType.GetProperty("Value", BindingFlags.Instance Or BindingFlags.Public).GetValue(keyValuePair, Nothing)

                                    ' Only the value's runtime type is tested; the key is added
                                    ' unchanged.
                                    If ReflectionUtility.IsIntegralType(sourceFieldSubValue_Value.GetType) Then

                                        sourceFieldValue_AddMethod.Invoke(clonedFieldValue, New Object() {sourceFieldSubValueKey, sourceFieldSubValue_Value})

                                    Else

                                        sourceFieldValue_AddMethod.Invoke(clonedFieldValue, New Object() {sourceFieldSubValueKey, CloneUtility(Of T)._CloneUsingReflection(sourceFieldSubValue_Value)})

                                    End If

                                Next

                            End If
                        End If

                    End If

                End If
            End If

        Next

        Return clonedObject

    End Function


End Class

''' <summary>
''' On a property, keeps _CloneUsingReflection from copying it, so the clone keeps its constructor
''' default; the shown code checks the attribute only on properties.
''' </summary>
<AttributeUsage(AttributeTargets.Class Or AttributeTargets.Property Or AttributeTargets.Struct)> _
Public Class NotClonable
    Inherits Attribute

End Class
End Namespace
