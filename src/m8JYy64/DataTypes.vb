Imports Fk75Rar
Imports System.Runtime.InteropServices

Namespace Global.m8JYy64
Partial Friend NotInheritable Class q9JTs1y
    Partial Friend NotInheritable Class e2M8WyJ
        ''' <summary>
        ''' Values and Pending stay Nothing until assigned, so callers must create them before use.
        ''' </summary>
        Friend NotInheritable Class NamedQueueState
            Friend Name As String
            Friend Values As Dictionary(Of String, Object)
            Friend Pending As Queue(Of String)
        End Class
        ''' <summary>
        ''' Auto layout lets the runtime reorder these fields, so this structure cannot be marshaled
        ''' to unmanaged code.
        ''' </summary>
        <StructLayout(LayoutKind.Auto)>
        Friend Structure ScanFormState
            ''' <summary>
            ''' A structure, so assigning or passing it copies every field: the value fields below
            ''' change only in that copy, while the control, list, thread and array references still
            ''' point at the same objects.
            ''' </summary>
            Friend StatusLabel As Label
            Friend StartButton As Button
            Friend InputTextBox As TextBox
            Friend ResultsListBox As ListBox
            Friend OutputTextBox As TextBox
            Friend InfoLabel As Label
            Friend OptionCheckBox As CheckBox
            Friend ModeComboBox As ComboBox
            Friend Items As List(Of String)
            Friend ItemColors As List(Of Color)
            Friend WorkerThread As Threading.Thread
            ''' <summary>
            ''' In a new instance Count, Limit and ChartHeight start at 0, Timeout at TimeSpan.Zero
            ''' and RequestsPerMinute at 0.0, while the reference fields start as Nothing.
            ''' </summary>
            Friend Count As Integer
            Friend Timeout As TimeSpan
            Friend RequestsPerMinute As Double
            Friend Limit As Integer
            Friend ChartHeight As Integer
            Friend FilePaths As String()
        End Structure
        ''' <summary>
        ''' Auto layout again, so there is no marshaling and no fixed field order.
        ''' </summary>
        <StructLayout(LayoutKind.Auto)>
        Friend Structure BrowserFormState
            ''' <summary>
            ''' As with ScanFormState, copies share the controls and collections, and a new instance
            ''' has every field Nothing, so each must be assigned before it is read.
            ''' </summary>
            Friend StartButton As Button
            Friend StopButton As Button
            Friend StatusLabel As Label
            Friend Browser As WebBrowser
            Friend SourceComboBox As ComboBox
            Friend UrlTextBox As TextBox
            Friend LoadButton As Button
            Friend FilterTextBox As TextBox
            Friend DatePicker As DateTimePicker
            Friend LoadProgressBar As ProgressBar
            Friend LogTextBox As TextBox
            Friend ExportButton As Button
            Friend Headers As Dictionary(Of String, String)
            Friend Groups As Dictionary(Of String, List(Of String))
            ''' <summary>
            ''' One StringBuilder is shared by every copy of the structure, so text appended through
            ''' one copy shows in all of them.
            ''' </summary>
            Friend Buffer As Text.StringBuilder
            Friend Results As Dictionary(Of String, String)
        End Structure
        Partial Friend NotInheritable Class d3PEs18
            Friend NotInheritable Class Entry
                Friend Key As String
                Friend Count As Integer
                Friend Value As String
            End Class
            Friend NotInheritable Class EntryList
                ''' <summary>
                ''' Holds items of any type, so readers must cast each one, and the list itself is
                ''' Nothing until created.
                ''' </summary>
                Friend Items As List(Of Object)
            End Class
        End Class
        Friend NotInheritable Class i3LPj5a
            Friend N As String
        End Class
        Friend NotInheritable Class IndexSet
            Friend Name As String
            ''' <summary>
            ''' Size is kept by hand: nothing in this class keeps it equal to Keys.Count or
            ''' Values.Count, nor keeps Keys and Values the same length.
            ''' </summary>
            Friend Size As Integer
            Friend Keys As List(Of Integer)
            Friend Values As List(Of Integer)
        End Class
    End Class
    Friend NotInheritable Class NumberGroup
        Friend Name As String
        ''' <summary>
        ''' As with IndexSet.Size, this class does not tie Count to Values.Count.
        ''' </summary>
        Friend Count As Integer
        Friend Values As List(Of Integer)
    End Class
    Friend NotInheritable Class ObjectList
        Friend Items As List(Of Object)
    End Class
End Class
Friend Class Sx10Xfi
    Friend Class a0T5LgG : End Class
End Class
Friend NotInheritable Class NodeData
    Friend NotInheritable Class NameRange
        ''' <summary>
        ''' Start and Length are plain integers; nothing here checks them against Names or keeps
        ''' them non-negative.
        ''' </summary>
        Friend Start As Integer
        Friend Length As Integer
        Friend Names As List(Of String)
    End Class
    Friend NotInheritable Class NamedFlag
        Friend Index As Integer
        Friend Enabled As Boolean
        Friend Text As String
    End Class
    Friend NotInheritable Class TreeBinding
        ''' <summary>
        ''' These are initialized per instance, so each new TreeBinding creates its own TreeView and
        ''' TextBox, and no two bindings share controls.
        ''' </summary>
        Friend Tree As New TreeView
        Friend Editor As New TextBox
    End Class
End Class
Friend NotInheritable Class TextStatistics
    ''' <summary>
    ''' Lines is Nothing until assigned, while MatchCount and NestingScore start at 0.
    ''' </summary>
    Friend Lines As List(Of String)
    Friend MatchCount As Integer
    Friend NestingScore As Integer
End Class
End Namespace
