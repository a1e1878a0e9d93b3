' Stand-ins for IronRuby's builtin types: handles on objects that live in the ruby process of
' Ruby.vb, which the DLR creates instances of and invokes members on.
Namespace Builtins
    Public Class RubyObject
        Inherits DynamicObject
        Friend ReadOnly Context As RubyContext
        Friend ReadOnly Id As String

        Friend Sub New(context As RubyContext, id As String)
            Me.Context = context
            Me.Id = id
        End Sub

        Public Overrides Function TryInvokeMember(binder As InvokeMemberBinder, args() As Object, ByRef result As Object) As Boolean
            result = Context.Send("call", Me, binder.Name, args)
            Return True
        End Function
    End Class

    Public Class RubyClass
        Inherits RubyObject

        Friend Sub New(context As RubyContext, id As String)
            MyBase.New(context, id)
        End Sub

        Public Overrides Function TryCreateInstance(binder As CreateInstanceBinder, args() As Object, ByRef result As Object) As Boolean
            result = Context.Send("new", Me, args)
            Return True
        End Function
    End Class

    Public Class RubyArray
        Inherits List(Of Object)
    End Class
End Namespace
