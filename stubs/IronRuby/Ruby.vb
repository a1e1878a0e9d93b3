' Stand-in for IronRuby's hosting entry point. The DLR's own ScriptEngine runs over a minimal
' LanguageContext that hands each Ruby call, one at a time, to Debian's ruby running bridge.rb.
Imports System.Diagnostics
Imports System.Globalization
Imports System.IO
Imports System.Text

''' <summary>
''' Hosts Ruby through the DLR with a language context that starts an external ruby process running
''' bridge.rb and trades one line per request over its standard input and output, under a lock.
''' IronRuby, by contrast, compiles and runs Ruby code inside the .NET process.
''' </summary>
Public NotInheritable Class Ruby
    Public Shared Function CreateEngine() As ScriptEngine
        Dim setup As New ScriptRuntimeSetup()
        setup.LanguageSetups.Add(New LanguageSetup(GetType(RubyContext).AssemblyQualifiedName, "Ruby", {"ruby"}, {".rb"}))
        Return New ScriptRuntime(setup).GetEngine("ruby")
    End Function
End Class

Friend Class RubyContext
    Inherits LanguageContext
    Private ReadOnly ruby As Process

    Public Sub New(manager As ScriptDomainManager, options As IDictionary(Of String, Object))
        MyBase.New(manager)
        Dim bridge = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "bridge.rb")
        Dim info As New ProcessStartInfo("ruby", """" & bridge & """")
        info.UseShellExecute = False
        info.RedirectStandardInput = True
        info.RedirectStandardOutput = True
        ruby = Process.Start(info)
    End Sub

    Public Overrides Function CompileSourceCode(sourceUnit As SourceUnit, options As CompilerOptions, errorSink As ErrorSink) As ScriptCode
        Return New RubyCode(sourceUnit)
    End Function

    ''' <summary>Sends one request to ruby and returns its answer as a .NET value.</summary>
    Friend Function Send(request As String, ParamArray values() As Object) As Object
        SyncLock ruby
            ruby.StandardInput.WriteLine(request & " " & String.Join(" ", Array.ConvertAll(values, AddressOf Encode)))
            Dim answer = New Queue(Of String)(ruby.StandardOutput.ReadLine().Split(" "c))
            Dim status = answer.Dequeue()
            Dim result = Decode(answer)
            If status <> "ok" Then Throw New InvalidOperationException(result)
            Return result
        End SyncLock
    End Function

    Private Function Encode(value As Object) As String
        If value Is Nothing Then Return "n"
        If TypeOf value Is String Then Return "s" & Convert.ToBase64String(Encoding.UTF8.GetBytes(value))
        If TypeOf value Is RubyObject Then Return "h" & DirectCast(value, RubyObject).Id
        If TypeOf value Is Object() Then Return "a" & DirectCast(value, Object()).Length & " " & String.Join(" ", Array.ConvertAll(DirectCast(value, Object()), AddressOf Encode))
        If TypeOf value Is Double OrElse TypeOf value Is Single Then Return "d" & CDbl(value).ToString("R", CultureInfo.InvariantCulture)
        Return "i" & CLng(value)
    End Function

    Private Function Decode(tokens As Queue(Of String)) As Object
        Dim token = tokens.Dequeue(), rest = token.Substring(1)
        Select Case token(0)
            Case "i"c
                Dim number = Long.Parse(rest)
                If number >= Integer.MinValue AndAlso number <= Integer.MaxValue Then Return CInt(number)
                Return number
            Case "d"c : Return Double.Parse(rest, CultureInfo.InvariantCulture)
            Case "s"c : Return Encoding.UTF8.GetString(Convert.FromBase64String(rest))
            Case "h"c : Return New RubyObject(Me, rest)
            Case "c"c : Return New RubyClass(Me, rest)
            Case "a"c
                Dim items As New RubyArray()
                For i = 1 To CInt(rest)
                    items.Add(Decode(tokens))
                Next
                Return items
        End Select
        Return Nothing
    End Function

    ''' <summary>Runs a script's source and makes the classes that it defines global variables.</summary>
    Private Class RubyCode
        Inherits ScriptCode

        Public Sub New(sourceUnit As SourceUnit)
            MyBase.New(sourceUnit)
        End Sub

        ''' <summary>
        ''' Always returns Nothing, whatever the script's last value. In IronRuby, executing a
        ''' script yields the value of its last expression.
        ''' </summary>
        Public Overrides Function Run(scope As Scope) As Object
            Dim context As RubyContext = LanguageContext
            For Each pair In context.Send("run", SourceUnit.GetCode(), SourceUnit.Path)
                context.ScopeSetVariable(context.DomainManager.Globals, pair(0), pair(1))
            Next
            Return Nothing
        End Function
    End Class
End Class
