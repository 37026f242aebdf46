''' <summary>
''' Holds the note that clsListView adds, in parentheses, to rows of unreadable news categories.
''' </summary>
Module mdlMain
    Public strFixCanNotReadNews As String = "ไม่มีสิทธิ์ในการอ่านข่าว"

End Module
