' Stand-in for the CAD host's NetHook API. A CAD system is not rebuilt here: this holds only the
' members that the plug-in calls, working on plain-text part files (one record a line, fields
' separated by spaces, the name last; the README describes them):
'   machine <kind>                                                   a machine group; the last one is current
'   group <id> <parentId> <name>                                     a group of operations
'   op <id> <parentId> <opCode> <toolType> <diameter> <cornerRadius> <name>
'   options <opId> <option>=<True|False> ...                         written by ImportOperation
Imports System.Globalization
Imports System.IO

Namespace Mastercam.App.Types
    Public Enum MCamReturn
        NoErrors = 0
    End Enum

    Public Class MCamEvent
    End Class
End Namespace

Namespace Mastercam.App
    ''' <summary>
    ''' The host creates the plug-in's class and calls these four.
    ''' </summary>
    Public MustInherit Class NetHook3App
        Public MustOverride Function Init(ByVal param As Integer) As Types.MCamReturn
        Public MustOverride Function Run(ByVal param As Integer) As Types.MCamReturn
        Public MustOverride Function Close(ByVal param As Integer) As Types.MCamReturn
        Public MustOverride Function Notify(ByVal e As Types.MCamEvent) As Types.MCamReturn
    End Class
End Namespace

Namespace Mastercam.Database.Types
    Public Enum ToolType
        Undefined = 0
        Endmill = 1
        Ballmill = 2
        Drill = 3
    End Enum
End Namespace

Namespace Mastercam.Database
    Public Class Tool
        Public ToolTypeID As Types.ToolType
        Public Diameter As Double
        Public CornerRadius As Double
    End Class
End Namespace

Namespace Mastercam.Support.Types
    Public Class ExternalGroupsFileData
        Public ID As Integer
        Public ParentID As Integer
        Public Name As String
    End Class

    Public Class ExternalOpsFileData
        Public OpIdn As Integer
        Public ParentID As Integer
        Public OpCode As Integer
        Public Name As String
        Public OpTool As Database.Tool
    End Class
End Namespace

Namespace Mastercam.IO
    Public Class FileManager
        ''' <summary>
        ''' The part that is open in the host; the host sets it.
        ''' </summary>
        Public Shared Property CurrentFileName As String = ""

        ''' <summary>
        ''' Writes the current part to the given path plus the part extension.
        ''' </summary>
        Public Shared Function SaveAsDefaultName(ByVal fileName As String) As Boolean
            Dim text As String = If(File.Exists(CurrentFileName), File.ReadAllText(CurrentFileName), "")
            File.WriteAllText(fileName & Support.PartFile.Extension, text)
            Return True
        End Function
    End Class
End Namespace

Namespace Mastercam.Support
    Friend Module PartFile
        Public Const Extension As String = ".txt"

        ''' <summary>
        ''' The records of a part file, each split into its kind, its fields and its name.
        ''' </summary>
        Public Function ReadRecords(ByVal fileName As String, ByVal kind As String, ByVal fieldCount As Integer) As List(Of String())
            Dim records As New List(Of String())
            For Each line As String In File.ReadAllLines(fileName)
                Dim fields As String() = line.Trim().Split(New Char() {" "c}, fieldCount + 2)
                If fields(0) = kind Then
                    If fields.Length = fieldCount + 1 Then ReDim Preserve fields(fieldCount + 1)
                    records.Add(fields)
                End If
            Next
            Return records
        End Function

        Public Function Number(ByVal text As String) As Double
            Return Double.Parse(text, CultureInfo.InvariantCulture)
        End Function

        Public Function ToOpData(ByVal fields As String()) As Types.ExternalOpsFileData
            Return New Types.ExternalOpsFileData With {.OpIdn = CInt(fields(1)), .ParentID = CInt(fields(2)), .OpCode = CInt(fields(3)),
                .OpTool = New Database.Tool With {.ToolTypeID = CType(CInt(fields(4)), Database.Types.ToolType), .Diameter = Number(fields(5)), .CornerRadius = Number(fields(6))},
                .Name = If(fields(7), "")}
        End Function
    End Module

    Public Class SearchManager
        ''' <summary>
        ''' The tools of the file's operations; False when the file can't be read.
        ''' </summary>
        Public Shared Function GetToolsInExternalFile(ByVal fileName As String, ByRef tools As Database.Tool()) As Boolean
            Try
                tools = ReadRecords(fileName, "op", 6).Select(Function(f) ToOpData(f).OpTool).Where(Function(t) t.ToolTypeID <> Database.Types.ToolType.Undefined).ToArray()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Shared Function GetOpGroupDataInExternalFile(ByVal fileName As String, ByRef groups As Types.ExternalGroupsFileData(), ByRef ops As Types.ExternalOpsFileData()) As Boolean
            Try
                groups = ReadRecords(fileName, "group", 2).Select(Function(f) New Types.ExternalGroupsFileData With {.ID = CInt(f(1)), .ParentID = CInt(f(2)), .Name = If(f(3), "")}).ToArray()
                ops = ReadRecords(fileName, "op", 6).Select(Function(f) ToOpData(f)).ToArray()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Class

    Public Class MachineDefManager
        Public Shared Function IsCurrentMachineGroupMill() As Boolean
            Try
                Dim machines = ReadRecords(IO.FileManager.CurrentFileName, "machine", 0)
                Return machines.Count > 0 AndAlso machines.Last()(1) = "mill"
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Shared Function CreateMillMachineGroup() As Boolean
            File.AppendAllText(IO.FileManager.CurrentFileName, "machine mill" & Environment.NewLine)
            Return True
        End Function
    End Class
End Namespace

Namespace Mastercam.Operations
    Public Class OperationsManager
        Public Class ImportOptions
            Public FilePath As String
            Public OperationID As Integer
            Public CalcFeedsAndSpeed As Boolean
            Public DisableDuplicateToolCheck As Boolean
            Public ImportOperationGeometry As Boolean
            Public ImportOperationGroups As Boolean
            Public SetOpViewsToCurrentSystemViews As Boolean
        End Class

        ''' <summary>
        ''' Copies the operation, and its group when groups are imported, from the options' file into
        ''' the current part, followed by the options it was imported with. False when the file can't
        ''' be read or holds no such operation.
        ''' </summary>
        Public Shared Function ImportOperation(ByVal options As ImportOptions) As Boolean
            Try
                Dim op As String() = Support.ReadRecords(options.FilePath, "op", 6).FirstOrDefault(Function(f) CInt(f(1)) = options.OperationID)
                If op Is Nothing Then Return False
                Dim lines As New List(Of String)
                If options.ImportOperationGroups Then
                    lines.AddRange(Support.ReadRecords(options.FilePath, "group", 2).Where(Function(g) g(1) = op(2)).Select(Function(g) String.Join(" ", g).TrimEnd()))
                End If
                lines.Add(String.Join(" ", op).TrimEnd())
                lines.Add(String.Format("options {0} CalcFeedsAndSpeed={1} DisableDuplicateToolCheck={2} ImportOperationGeometry={3} ImportOperationGroups={4} SetOpViewsToCurrentSystemViews={5}",
                    options.OperationID, options.CalcFeedsAndSpeed, options.DisableDuplicateToolCheck, options.ImportOperationGeometry, options.ImportOperationGroups, options.SetOpViewsToCurrentSystemViews))
                File.AppendAllLines(IO.FileManager.CurrentFileName, lines)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Class
End Namespace
