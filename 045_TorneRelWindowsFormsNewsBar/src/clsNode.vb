''' <summary>
''' Holds the news-source list as flat records and mirrors it into a two-level TreeView keyed by
''' StringID. Root records have an empty StringIDParent; child records point at a root through it.
''' </summary>
Public Class clsNode
    Private Structure Data
        Dim ThaiName As String
        Dim EngName As String
        Dim StringID As String
        Dim StringIDParent As String
        Dim Selected As Boolean
    End Structure
    ''' <summary>
    ''' Items are boxed Data structures, so reading one gives a copy; any change to Selected must be
    ''' written back with .Item(i) = ... or it is lost.
    ''' </summary>
    Private mArray As ArrayList
    Public Sub New()
        Try
            mArray = New ArrayList
        Catch ex As Exception
            Throw New Exception("clsNode Sub New " & ex.Message)
        End Try
    End Sub
    ''IN:ลบข้อมูลใน array ให้หมดค่า
    ''Release Date: 17/10/2009
    ''OUT:ได้ก็ต่อเมื่อลบข้อมูลใน ArrayList ให้หมดค่า
    ''PRE:mArray
    ''POST:''''
    ''Memo:  Public Function ClearArr() As String
    ''
    ''Error Condition:
    ''
    Public Function ClearArr()
        ' Clears every Selected flag and writes each record back, without touching the tree. The
        ' return value is always an empty string.
        Dim Structures As Data
        Try
            With mArray
                For intCount = 0 To .Count - 1
                    Structures = .Item(intCount)
                    If Structures.Selected Then
                        Structures.Selected = False
                        .Item(intCount) = Structures
                    End If
                Next
            End With
            Structures = Nothing
        Catch ex As Exception
            Throw New Exception("clsNode Function ClearArr " & ex.Message)
        End Try
        Return ""
    End Function
    'IN:ตรวจสอบsourceใน array
    'Release Date: 17/10/2009
    'OUT:ชื่อภาษาไทยของ source ที่ตรงกัน
    'PRE:mArray
    'POST:''''
    'Memo:  Public Function CheckSource(ByVal source As String) As String
    '
    'Error Condition:
    '
    Public Function CheckSource(ByVal source As String) As String
        ' Returns the Thai name of the first record whose StringID equals source, or an empty
        ' string when none matches or the list is empty.
        Dim Structures As Data
        Try
            With mArray
                For intCount = 0 To .Count - 1
                    Structures = .Item(intCount)
                    If Structures.StringID = source Then
                        Return Structures.ThaiName
                    End If
                Next
            End With
            Structures = Nothing
        Catch ex As Exception
            Throw New Exception("clsNode Function CheckSource " & ex.Message)
        End Try
        Return ""
    End Function
    'IN:เพิ่มข้อมูลกลุ่ม ad ที่ต้องการเช็คเอง
    'Release Date: 17/10/2009
    'OUT:ได้ก็ต่อเมื่อเพิ่มข้อมูลลง ArrayList ได้สวย
    'PRE:mArray
    'POST:''''
    'Memo: Public Sub Add(ByVal ThaiName As String, ByVal EngName As String, ByVal StringID As String,"
    '"                   ByVal StringIDParent As String)
    'Error Condition:
    '
    Public Sub Add(ByVal ThaiName As String, ByVal EngName As String, ByVal StringID As String,
                   ByVal StringIDParent As String)
        ' The StringIDParent argument only marks the record as a child; its own value is never
        ' stored.
        Dim Structures As Data
        Dim number As Integer
        Try
            With Structures
                .ThaiName = ThaiName
                .EngName = EngName
                .StringID = StringID
                If StringIDParent <> "" Then
                    ' The parent ID is StringID rounded down to a multiple of 100, e.g. "1234"
                    ' gives 12, then 1200, so the parent is "1200". StringID must then be numeric,
                    ' or the call fails with "clsNode Sub Add".
                    number = CLng(StringID) \ 100
                    number *= 100
                    .StringIDParent = CInt(number)
                Else
                    .StringIDParent = StringIDParent
                End If

                mArray.Add(Structures)
            End With
        Catch ex As Exception
            Throw New Exception("clsNode Sub Add " & ex.Message)
        End Try
    End Sub
    ''IN:parameter ที่ต้องการเช็ค KEY ของ treeview
    ''Release Date: 17/10/2009
    ''OUT:ได้ก็ต่อเมื่อ treeview เปลี่ยน node ตาม parameters ให้
    ''PRE:mArray
    ''POST:
    ''Memo:  Public Sub ArrCategory(ByVal Key As String, ByVal Checked As Boolean, ByRef node As TreeNode)
    ''Error Condition:
    Public Sub ArrCategory(ByVal Key As String, ByVal Checked As Boolean, ByRef node As TreeNode)
        ' node must be the tree node whose key is Key. Children follow node.Checked, not the
        ' Checked argument, and unchecking a child clears its parent's box.
        Dim Structures As Data
        Try
            With mArray
                For intCount = 0 To .Count - 1
                    Structures = .Item(intCount)
                    If Structures.StringIDParent = Key Then
                        node.Nodes(Structures.StringID).Checked = node.Checked
                    ElseIf Structures.StringID = Key And Checked = False And Structures.StringIDParent <> "" Then
                        node.Parent.Checked = False
                    End If
                Next
            End With
            Structures = Nothing
        Catch ex As Exception
            Throw New Exception("clsNode Sub ArrCategory " & ex.Message)
        End Try
    End Sub
    'IN: เพิ่มstructureลงtreeview
    'Release Date: 17/10/2009
    'OUT:''''
    'PRE:'''''''''''
    'POST:''''
    'Memo:  Public Sub AddToTreeview(ByRef treeview As TreeView, ByVal Lang As enumLanguage)
    '
    'Error Condition:
    '
    Public Sub AddToTreeview(ByRef treeview As TreeView, ByVal Lang As enumLanguage)
        ' Rebuilds the tree from scratch. Each child goes under the most recent root in list
        ' order, so every child must follow its parent; a child before any root fails because no
        ' root node exists yet.
        Dim Structures As Data
        Dim dfDocfieldnode As TreeNode
        Dim strText As String
        Dim strSIDParent As String
        Try
            'ล้าง treeview node
            treeview.Nodes.Clear()
            dfDocfieldnode = Nothing
            strText = ""
            strSIDParent = ""
            Dim intCount As Integer = 0
            For intCount = 0 To mArray.Count - 1
                'ดึงค่าstructure มาใส่ตัวแปร Structure
                Structures = mArray.Item(intCount)
                ' Only Thai shows Thai names; every other language value, ThaiEng included, shows
                ' English names.
                If Lang = enumLanguage.Thai Then
                    strText = Structures.ThaiName
                Else
                    strText = Structures.EngName
                End If

                'datafield ID
                strSIDParent = Structures.StringID
                'check parent ของ datafield
                If Structures.StringIDParent = "" Then
                    ' Node keys are StringIDs so the lookups by key in NodeCheckOK and
                    ' CheckStartValueProperty find these nodes.
                    dfDocfieldnode = treeview.Nodes.Add(strSIDParent, strText)
                Else
                    dfDocfieldnode.Nodes.Add(strSIDParent, strText)
                End If
            Next
            Structures = Nothing
        Catch ex As Exception
            Throw New Exception("clsNode Sub AddToTreeview " & ex.Message)
        End Try
    End Sub
    'IN: ตรวจ node ที่ถูกเลือกใน treeview
    'Release Date: 17/10/2009
    'OUT:string ของ StringID ที่ถูกเลือก
    'PRE:'''''''''''
    'POST:''''
    'Memo:  Public Function NodeCheckOK(ByRef treeview As TreeView) As String
    '
    'Error Condition:
    '
    Public Function NodeCheckOK(ByRef treeview As TreeView) As String
        ' Copies the tree's check states into Selected and returns the selected IDs quoted and
        ' comma-joined, e.g. "'100','105'", or an empty string when nothing is checked.
        Dim str As String = ""
        Dim Structures As Data
        Try
            With mArray
                For intCount = 0 To .Count - 1
                    Structures = CType(mArray.Item(intCount), Data)
                    'กรณีเป็นparent
                    If Structures.StringIDParent = "" Then
                        'เช็ค treeview
                        If treeview.Nodes(Structures.StringID).Checked Then
                            Structures.Selected = True
                        Else
                            Structures.Selected = False
                        End If
                    Else
                        ' A child is looked up under its derived parent key, so that key must be
                        ' the root it was placed under in AddToTreeview; otherwise no node is
                        ' found and the call fails.
                        If treeview.Nodes(Structures.StringIDParent).Nodes(Structures.StringID).Checked Then
                            Structures.Selected = True
                        Else
                            Structures.Selected = False
                        End If
                    End If
                    'set ค่า
                    .Item(intCount) = Structures
                    'create string ให้ค่าเริ่มต้น
                    If str = "" And Structures.Selected Then
                        str = "'" & Structures.StringID & "'"
                    ElseIf str <> "" And Structures.Selected Then
                        str &= ",'" & Structures.StringID & "'"
                    End If
                    Structures = Nothing
                Next
            End With
        Catch ex As Exception
            Throw New Exception("clsNode Sub NodeCheckOK " & ex.Message)
        End Try
        Return str
    End Function
    'IN:get ค่าว่าระบบจะ getค่าเ
    'Release Date: 04/Decorate/2009
    'OUT: ค่าจริงตัวแปร Boolean
    'PRE:mArray''''''''''''''
    'POST:''''
    'Memo:  Public Function CheckAllRadioButton() As Boolean
    '
    'Error Condition:
    '
    Public Function CheckAllRadioButton() As Boolean
        ' Returns True when no record is selected, including when the list is empty.
        Dim Structures As Data
        Try
            For intCount = 0 To mArray.Count - 1
                Structures = mArray.Item(intCount)
                If Structures.Selected = True Then
                    Return False
                End If
            Next
            Structures = Nothing
        Catch ex As Exception
            Throw New Exception("clsNode Function CheckAllRadioButton " & ex.Message)
        End Try
        Return True
    End Function
    'IN:parameter ที่ต้องการเช็ค KEY ของ treeview
    'Release Date: 17/10/2009
    'OUT:''''
    'PRE:mArray
    'POST:''''
    'Memo:  Public Sub CheckStartValueProperty(ByRef treeview As TreeView, ByVal strTemp As String)
    '
    'Error Condition:
    '
    Public Sub CheckStartValueProperty(ByRef treeview As TreeView, ByVal strTemp As String)
        ' strTemp is expected in the NodeCheckOK format. An ID counts as present when its quoted
        ' text, e.g. "'100'", appears in strTemp.
        Dim Structures As Data
        Try
            'check ว่าค่าที่ส่งเข้ามาเป็นค่าว่างหรือเปล่าถ้าสตริงที่ส่งเข้ามานั้นไม่เป็นค่าว่าง
            If strTemp <> "" Then
                treeview.CheckBoxes = True
                With mArray
                    For intCount = 0 To .Count - 1
                        Structures = CType(mArray.Item(intCount), Data)
                        'check treenode ว่าตัว parent ของ group ใน filed
                        If Structures.StringIDParent = "" Then
                            If InStr(strTemp, "'" & Structures.StringID & "'") > 0 Then
                                treeview.Nodes(Structures.StringID).Checked = True
                                Structures.Selected = True
                            Else
                                treeview.Nodes(Structures.StringID).Checked = False
                                Structures.Selected = False
                            End If
                        Else
                            If InStr(strTemp, "'" & Structures.StringID & "'") > 0 Then
                                treeview.Nodes(Structures.StringIDParent).Nodes(Structures.StringID).Checked = True
                                Structures.Selected = True
                            Else
                                treeview.Nodes(Structures.StringIDParent).Nodes(Structures.StringID).Checked = False
                                Structures.Selected = False
                            End If
                        End If
                        .Item(intCount) = Structures
                    Next
                End With
            Else
                ' An empty strTemp hides the check boxes and leaves every Selected flag as it was.
                treeview.CheckBoxes = False
            End If
        Catch ex As Exception
            Throw New Exception("clsNode Sub CheckStartValueProperty " & ex.Message)
        End Try
    End Sub
    'IN:parameter ที่ต้องการเช็ค KEY ของ treeview
    'Release Date: 17/10/2009
    'OUT:''''
    'PRE:mArray
    'POST:''''
    'Memo:  Public Function GetStrSector(ByVal str As String, ByVal lan As enumLanguage)
    '
    'Error Condition:
    '
    Public Function GetStrSector(ByVal str As String, ByVal lan As enumLanguage)
        ' Reverse lookup from a displayed name to its StringID; the first match wins, and an empty
        ' string is returned when nothing matches.
        Dim Structures As Data
        Dim strSectionCategory As String
        Try
            strSectionCategory = ""
            Dim intCount As Integer
            For intCount = 0 To mArray.Count - 1
                Structures = mArray.Item(intCount)
                ' Eng and ThaiEng both compare against the English name, the same name
                ' AddToTreeview shows for them.
                If lan = enumLanguage.Eng Or lan = enumLanguage.ThaiEng Then
                    If Structures.EngName = str Then
                        strSectionCategory = Structures.StringID
                        Exit For
                    End If
                Else
                    If Structures.ThaiName = str Then
                        strSectionCategory = Structures.StringID
                        Exit For
                    End If
                End If
            Next
            Return strSectionCategory
        Catch ex As Exception
            Throw New Exception("clsNode Function GetStrSector " & ex.Message)
        End Try
    End Function
    'IN:parameter ที่ต้องการเช็ค KEY ของ treeview
    'Release Date: 17/10/2009
    'OUT:''''
    'PRE:mArray
    'POST:''''
    'Memo:  Public Function GetStrArr() As Object
    '
    'Error Condition:
    '
    Public Function GetStrArr() As Object
        ' Builds the same quoted, comma-joined list as NodeCheckOK, but from the stored Selected
        ' flags without reading a tree.
        Dim Structures As Data
        Dim str As String
        Try
            str = ""
            Dim intCount As Integer
            For intCount = 0 To mArray.Count - 1
                Structures = mArray.Item(intCount)
                If Structures.Selected Then
                    str &= "'" & Structures.StringID & "',"
                End If
            Next
            If str <> "" Then
                ' Drops the trailing comma, e.g. "'100','105'," becomes "'100','105'".
                str = str.Remove(str.Length - 1, 1)
            End If
            Return str
        Catch ex As Exception
            Throw New Exception("clsNode Function GetStrArr " & ex.Message)
        End Try
    End Function
End Class
