' Declares MeetingSequences, an empty class, with late binding allowed.
Option Strict Off
Option Explicit On

Public Class MeetingSequences
End Class
