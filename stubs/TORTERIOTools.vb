' Stand-in for the maker's general helper library TORTERIOTools: messages and string parts.
Namespace TORTERIO.TORTERIOTools

    Public Class TORTERIOMessaging

        Public Enum MsgTypes
            Undefined
            Auto
            VBA
            Err
            MsgType_Error
            Critical_STOPP
            Critikal
            ERR_CANCEL
            WARNING
            WarnungEinfach
        End Enum

        ''' <summary>Writes the message to the console, with the exception's message when one is passed.</summary>
        Public Shared Sub MessageAdd2(Message As String, Optional Detail As Object = Nothing,
                                      Optional MsgType As MsgTypes = MsgTypes.Undefined,
                                      Optional Flag As Boolean = False, Optional Extra As Object = Nothing)
            Dim ex As Exception = TryCast(Detail, Exception)
            Console.WriteLine(Message & If(ex IsNot Nothing, " " & ex.Message, ""))
        End Sub

    End Class

End Namespace
