Namespace TALMEBEX.Infrastructure.Interface.Services
    ''' <summary>Translates entities between the screens' and the services' types.</summary>
    Public Interface IEntityTranslatorService
        ''' <summary>
        ''' Registration only appends to a list. When several registered translators accept the same
        ''' pair of types, EntityTranslatorService uses the one registered first.
        ''' </summary>
        Sub RegisterEntityTranslator(translator As IEntityTranslator)
        ''' <summary>Arrays translate element by element; Nothing stays Nothing.</summary>
        Function Translate(Of T)(source As Object) As T
    End Interface

    ''' <summary>
    ''' The service calls Translate on a translator only after its CanTranslate returned True for
    ''' the target type and the source's runtime type.
    ''' </summary>
    Public Interface IEntityTranslator
        Function CanTranslate(targetType As Type, sourceType As Type) As Boolean
        ''' <summary>
        ''' The service is passed in so that a translator can send nested values, such as lists of
        ''' child entities, back through the same registry.
        ''' </summary>
        Function Translate(service As IEntityTranslatorService, targetType As Type, source As Object) As Object
    End Interface
End Namespace

Namespace TALMEBEX.Infrastructure.Library.EntityTranslators
    ''' <summary>A two-way translator between a client entity and a service entity.</summary>
    Public MustInherit Class EntityMapperTranslator(Of TBusiness, TService)
        Implements [Interface].Services.IEntityTranslator

        Public Function CanTranslate(targetType As Type, sourceType As Type) As Boolean Implements [Interface].Services.IEntityTranslator.CanTranslate
            ' The types are compared by identity, in either direction. A subclass of either entity
            ' type does not match, so each concrete pair needs its own registered translator.
            Return (targetType Is GetType(TBusiness) AndAlso sourceType Is GetType(TService)) OrElse
                   (targetType Is GetType(TService) AndAlso sourceType Is GetType(TBusiness))
        End Function

        Public Function Translate(service As [Interface].Services.IEntityTranslatorService, targetType As Type, source As Object) As Object Implements [Interface].Services.IEntityTranslator.Translate
            If targetType Is GetType(TBusiness) AndAlso TypeOf source Is TService Then Return ServiceToBusiness(service, CType(source, TService))
            If targetType Is GetType(TService) AndAlso TypeOf source Is TBusiness Then Return BusinessToService(service, CType(source, TBusiness))
            ' This is reached when neither direction fits the target type and the source's runtime
            ' type.
            Throw New ArgumentException("No translation from " & source.GetType().FullName & " to " & targetType.FullName)
        End Function

        Protected MustOverride Function BusinessToService(service As [Interface].Services.IEntityTranslatorService, value As TBusiness) As TService
        Protected MustOverride Function ServiceToBusiness(service As [Interface].Services.IEntityTranslatorService, value As TService) As TBusiness
    End Class

    ''' <summary>Picks the registered translator by source and target type.</summary>
    Public Class EntityTranslatorService
        Implements [Interface].Services.IEntityTranslatorService

        ''' <summary>
        ''' Translate searches these in registration order.
        ''' </summary>
        Private ReadOnly _translators As New List(Of [Interface].Services.IEntityTranslator)

        Public Sub RegisterEntityTranslator(translator As [Interface].Services.IEntityTranslator) Implements [Interface].Services.IEntityTranslatorService.RegisterEntityTranslator
            _translators.Add(translator)
        End Sub

        Public Function Translate(Of T)(source As Object) As T Implements [Interface].Services.IEntityTranslatorService.Translate
            ' For an array T, the result is built with T's element type, so this cast holds.
            Return CType(Translate(GetType(T), source), T)
        End Function

        Public Function Translate(targetType As Type, source As Object) As Object
            ' Nothing comes back as Nothing before any type check, both for a whole value and for
            ' each array element.
            If source Is Nothing Then Return Nothing
            ' Arrays are translated element by element into a new array of the target's element
            ' type. For example, a three-item service array translated to a client array yields
            ' three items, where item 0 comes from source item 0. An empty array yields an empty
            ' array.
            If targetType.IsArray AndAlso TypeOf source Is Array Then
                Dim items As Array = CType(source, Array)
                Dim result As Array = Array.CreateInstance(targetType.GetElementType(), items.Length)
                For index As Integer = 0 To items.Length - 1
                    result.SetValue(Translate(targetType.GetElementType(), items.GetValue(index)), index)
                Next
                Return result
            End If
            ' The lookup uses the source's runtime type, not its declared type.
            Dim translator As [Interface].Services.IEntityTranslator = _translators.FirstOrDefault(Function(t) t.CanTranslate(targetType, source.GetType()))
            ' When no translator matches, the exception names both types.
            If translator Is Nothing Then Throw New InvalidOperationException("No translator from " & source.GetType().FullName & " to " & targetType.FullName)
            Return translator.Translate(Me, targetType, source)
        End Function
    End Class
End Namespace
