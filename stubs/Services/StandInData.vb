' Stand-in for the servers' databases: loads the plain data file the stand-in services read.
Imports System.IO
Imports System.Reflection

Namespace StandIn

    ''' <summary>
    ''' The stand-in data file, StandInData.xml, read once from beside this assembly.
    ''' </summary>
    Friend Module StandInData

        Public ReadOnly Root As XElement = XElement.Load(Path.Combine(Path.GetDirectoryName(New Uri(Assembly.GetExecutingAssembly().CodeBase).LocalPath), "StandInData.xml"))

        ''' <summary>
        ''' Rows are in use unless marked Active="false".
        ''' </summary>
        Public Function IsActive(ByVal row As XElement) As Boolean
            Return row.@Active <> "false"
        End Function

    End Module

End Namespace
