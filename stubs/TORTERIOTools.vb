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

Namespace TORTERIO.TORTERIOTools

    Public Class TORTERIOString
        ''' <summary>The PartNo-th part of the text, counted from 1; "" past the last part.</summary>
        Public Shared Function TORTERIO_StringPart(Text As String, PartNo As Integer, Separator As String) As String
            Dim parts As String() = Text.Split({Separator}, StringSplitOptions.None)
            If PartNo < 1 OrElse PartNo > parts.Length Then Return ""
            Return parts(PartNo - 1)
        End Function
    End Class

End Namespace
