' Stand-in for the host editor's page-script parser: reads and rewrites the actions of one function.
Imports System.Text.RegularExpressions

Namespace LMScriptParserPrj10

    Public Interface CLMScriptParser10
        Sub GetEventActionInFunction(ByVal script As String, ByVal fname As String, ByRef actions() As String)
        Sub SetEventActionInFunction(ByVal script As String, ByVal fname As String, ByVal actions() As String, ByRef newScript As String)
    End Interface

    Public Class CLMScriptParser10Class
        Implements CLMScriptParser10

        ' Finds "function fname(...) {" and its matching "}"; False when the function is absent.
        Private Shared Function FindBody(ByVal script As String, ByVal fname As String, ByRef openAt As Integer, ByRef closeAt As Integer) As Boolean
            Dim m As Match = Regex.Match(script, "\bfunction\s+" & Regex.Escape(fname) & "\s*\([^)]*\)\s*\{")
            If Not m.Success Then Return False
            openAt = m.Index + m.Length - 1
            Dim depth As Integer = 0
            For i As Integer = openAt To script.Length - 1
                If script(i) = "{"c Then depth += 1
                If script(i) = "}"c Then depth -= 1
                If depth = 0 Then
                    closeAt = i
                    Return True
                End If
            Next
            Return False
        End Function

        ' The statements of the function body, each trimmed: cut after a ";" or a closing "}" at
        ' the body's top level, outside quotes.
        Public Sub GetEventActionInFunction(ByVal script As String, ByVal fname As String, ByRef actions() As String) Implements CLMScriptParser10.GetEventActionInFunction
            Dim openAt, closeAt As Integer
            actions = Nothing
            If script Is Nothing OrElse Not FindBody(script, fname, openAt, closeAt) Then Exit Sub
            Dim body As String = script.Substring(openAt + 1, closeAt - openAt - 1)
            Dim list As New List(Of String)
            Dim start As Integer = 0, depth As Integer = 0
            Dim quote As Char = Nothing
            For i As Integer = 0 To body.Length - 1
                Dim c As Char = body(i)
                If quote <> Nothing Then
                    If c = "\"c Then
                        i += 1
                    ElseIf c = quote Then
                        quote = Nothing
                    End If
                    Continue For
                End If
                Select Case c
                    Case """"c, "'"c : quote = c
                    Case "("c, "{"c, "["c : depth += 1
                    Case ")"c, "]"c : depth -= 1
                    Case "}"c
                        depth -= 1
                        If depth = 0 Then list.Add(body.Substring(start, i + 1 - start).Trim()) : start = i + 1
                    Case ";"c
                        If depth = 0 Then list.Add(body.Substring(start, i + 1 - start).Trim()) : start = i + 1
                End Select
            Next
            If body.Substring(start).Trim() <> "" Then list.Add(body.Substring(start).Trim())
            list.RemoveAll(Function(s) s = "" OrElse s = ";")
            actions = list.ToArray()
        End Sub

        ' Replaces the function's body with the actions, one per line; appends the function when absent.
        Public Sub SetEventActionInFunction(ByVal script As String, ByVal fname As String, ByVal actions() As String, ByRef newScript As String) Implements CLMScriptParser10.SetEventActionInFunction
            Dim openAt, closeAt As Integer
            If script Is Nothing Then script = ""
            Dim body As String = vbLf
            If actions IsNot Nothing Then
                For Each a As String In actions
                    If a <> "" Then body &= a & vbLf
                Next
            End If
            If FindBody(script, fname, openAt, closeAt) Then
                newScript = script.Substring(0, openAt + 1) & body & script.Substring(closeAt)
            Else
                If script <> "" AndAlso Not script.EndsWith(vbLf) Then script &= vbLf
                newScript = script & "function " & fname & "()" & vbLf & "{" & body & "}" & vbLf
            End If
        End Sub

    End Class

End Namespace
