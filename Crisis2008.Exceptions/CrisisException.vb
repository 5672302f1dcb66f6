''' <summary>
''' This class is the common ancestor of all Crisis exceptions.
''' </summary>
Public Class CrisisException
    Inherits Exception
    ''' <summary>
    ''' Creates a new CrisisException with the default message.
    ''' </summary>
    Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Creates a new CrisisException with a custom message
    ''' </summary>
    ''' <param name="message">The exception message</param>
    Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
    ''' <summary>
    ''' Creates a new CrisisException with a custom message, and a link to the original exception.
    ''' </summary>
    ''' <param name="message">The exception message</param>
    ''' <param name="inner">The generating exception</param>
    Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub

    Private Shared Function getSingleStringByList(ByVal listOfMessages As IList) As String
        Dim toRet As String = ""
        ' first turns True at the first kept entry, so vbCrLf goes only between kept entries: {" a
        ' ", "", "b"} gives "a" & vbCrLf & "b", and a list with no text gives an empty message.
        Dim first As Boolean = False

        For i As Integer = 0 To listOfMessages.Count - 1
            ' ToString is called on every item, so a Nothing entry throws; entries that trim to
            ' empty are skipped.
            If listOfMessages(i).ToString().Trim().Length > 0 Then
                If first Then
                    toRet &= vbCrLf
                Else
                    first = True
                End If
                toRet &= listOfMessages(i).ToString().Trim()
            End If
        Next
        Return toRet
    End Function

    Private Shared Function getSingleStringByList(ByVal listOfMessages As IList(Of String)) As String
        Dim toRet As String = ""
        Dim first As Boolean = False

        For i As Integer = 0 To listOfMessages.Count - 1
            ' Same rule as the untyped version; a Nothing string throws on Trim.
            If listOfMessages(i).Trim().Length > 0 Then
                If first Then
                    toRet &= vbCrLf
                Else
                    first = True
                End If
                toRet &= listOfMessages(i).Trim()
            End If
        Next
        Return toRet
    End Function

    ''' <summary>
    ''' Creates a new CrisisException with a list of messages
    ''' </summary>
    ''' <param name="listOfMessages">A list of messages, to be concatenated to form the final message</param>
    Sub New(ByVal listOfMessages As IList)
        ' The list itself must not be Nothing, since Count is read before the base constructor
        ' runs.
        MyBase.New(getSingleStringByList(listOfMessages))
    End Sub
    ''' <summary>
    ''' Creates a new CrisisException with a list of messages
    ''' </summary>
    ''' <param name="listOfMessages">A list of messages, to be concatenated to form the final message</param>
    Sub New(ByVal listOfMessages As IList(Of String))
        MyBase.New(getSingleStringByList(listOfMessages))
    End Sub

End Class
