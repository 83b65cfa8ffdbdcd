' Contract for objects that expose a readable and settable ADODB Recordset.
Namespace Access
    <CLSCompliant(False)> Public Interface IDataADODB
        Property RecordSet() As ADODB.Recordset
    End Interface
End Namespace
