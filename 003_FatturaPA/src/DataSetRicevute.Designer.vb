Option Strict Off
Option Explicit On

Partial Public Class DataSetRicevute
    Inherits Global.System.Data.DataSet
    
    Partial Public Class TESTATEDataTable
        Inherits Global.System.Data.TypedTableBase(Of TESTATERow)
        
        Private columnDATARICEZIONE As Global.System.Data.DataColumn
        
        Private columnTIPORE As Global.System.Data.DataColumn
        
        Private columnCEDENTE As Global.System.Data.DataColumn
        
        Private columnCODICEFISCALECEDENTE As Global.System.Data.DataColumn
        
        Private columnPARTITAIVACEDENTE As Global.System.Data.DataColumn
        
        Private columnCESSIONARIO As Global.System.Data.DataColumn
        
        Private columnCODICEFISCALECESSIONARIO As Global.System.Data.DataColumn
        
        Private columnPARTITAIVACESSIONARIO As Global.System.Data.DataColumn
        
        Private columnDATA As Global.System.Data.DataColumn
        
        Private columnNUMERO As Global.System.Data.DataColumn
        
        Private columnTOTALEDOC As Global.System.Data.DataColumn
        
        Private columnNOMEFILEXML As Global.System.Data.DataColumn
        
        Private columnVISUALIZZASTAMPA As Global.System.Data.DataColumn
        
        Private columnANNO As Global.System.Data.DataColumn
        
        Private columnMESE As Global.System.Data.DataColumn
        
        Private columnFormatoTrasmissione As Global.System.Data.DataColumn
        
        Private columnNTESTATA As Global.System.Data.DataColumn
        
        Private columnTipo As Global.System.Data.DataColumn
        
        Private columnPROGRESSIVOINVIO As Global.System.Data.DataColumn
        
        Private columnANNOABACO As Global.System.Data.DataColumn
        
        Private columnNTESTATAABACO As Global.System.Data.DataColumn
        
        Private columnRegistrata As Global.System.Data.DataColumn
        
        Private columnLETTO As Global.System.Data.DataColumn
        
        Private columnCONTOTESTATA As Global.System.Data.DataColumn
        
        Private columnDETRAIBILETESTATA As Global.System.Data.DataColumn
        
        Private columnCONTODESCRIZIONETESTATA As Global.System.Data.DataColumn
        
        Private columnROSSO As Global.System.Data.DataColumn
        
        Private columnIdSDI As Global.System.Data.DataColumn
        
        Private columnCOLORE As Global.System.Data.DataColumn
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property ANNOABACOColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnANNOABACO
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property NTESTATAABACOColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnNTESTATAABACO
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property RegistrataColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnRegistrata
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property LETTOColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnLETTO
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property CONTOTESTATAColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCONTOTESTATA
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property DETRAIBILETESTATAColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnDETRAIBILETESTATA
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property CONTODESCRIZIONETESTATAColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCONTODESCRIZIONETESTATA
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property ROSSOColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnROSSO
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property IdSDIColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnIdSDI
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public ReadOnly Property COLOREColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCOLORE
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0"),  _
         Global.System.ComponentModel.Browsable(false)>  _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Default ReadOnly Property Item(ByVal index As Integer) As TESTATERow
            Get
                Return CType(Me.Rows(index),TESTATERow)
            End Get
        End Property
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event TESTATERowChanging As TESTATERowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event TESTATERowChanged As TESTATERowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event TESTATERowDeleting As TESTATERowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Event TESTATERowDeleted As TESTATERowChangeEventHandler
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Sub AddTESTATERow(ByVal row As TESTATERow)
            Me.Rows.Add(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overloads Function AddTESTATERow( _
                    ByVal DATARICEZIONE As String,  _
                    ByVal TIPORE As String,  _
                    ByVal CEDENTE As String,  _
                    ByVal CODICEFISCALECEDENTE As String,  _
                    ByVal PARTITAIVACEDENTE As String,  _
                    ByVal CESSIONARIO As String,  _
                    ByVal CODICEFISCALECESSIONARIO As String,  _
                    ByVal PARTITAIVACESSIONARIO As String,  _
                    ByVal DATA As String,  _
                    ByVal NUMERO As String,  _
                    ByVal TOTALEDOC As String,  _
                    ByVal NOMEFILEXML As String,  _
                    ByVal VISUALIZZASTAMPA As String,  _
                    ByVal ANNO As String,  _
                    ByVal MESE As String,  _
                    ByVal FormatoTrasmissione As String,  _
                    ByVal NTESTATA As String,  _
                    ByVal Tipo As String,  _
                    ByVal PROGRESSIVOINVIO As String,  _
                    ByVal ANNOABACO As String,  _
                    ByVal NTESTATAABACO As String,  _
                    ByVal Registrata As String,  _
                    ByVal LETTO As String,  _
                    ByVal CONTOTESTATA As String,  _
                    ByVal DETRAIBILETESTATA As String,  _
                    ByVal CONTODESCRIZIONETESTATA As String,  _
                    ByVal ROSSO As String,  _
                    ByVal IdSDI As String,  _
                    ByVal COLORE As String) As TESTATERow
            Dim rowTESTATERow As TESTATERow = CType(Me.NewRow,TESTATERow)
            Dim columnValuesArray() As Object = New Object() {DATARICEZIONE, TIPORE, CEDENTE, CODICEFISCALECEDENTE, PARTITAIVACEDENTE, CESSIONARIO, CODICEFISCALECESSIONARIO, PARTITAIVACESSIONARIO, DATA, NUMERO, TOTALEDOC, NOMEFILEXML, VISUALIZZASTAMPA, ANNO, MESE, FormatoTrasmissione, NTESTATA, Tipo, PROGRESSIVOINVIO, ANNOABACO, NTESTATAABACO, Registrata, LETTO, CONTOTESTATA, DETRAIBILETESTATA, CONTODESCRIZIONETESTATA, ROSSO, IdSDI, COLORE}
            rowTESTATERow.ItemArray = columnValuesArray
            Me.Rows.Add(rowTESTATERow)
            Return rowTESTATERow
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As TESTATEDataTable = CType(MyBase.Clone,TESTATEDataTable)
            cln.InitVars
            Return cln
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New TESTATEDataTable()
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnDATARICEZIONE = MyBase.Columns("DATARICEZIONE")
            Me.columnTIPORE = MyBase.Columns("TIPORE")
            Me.columnCEDENTE = MyBase.Columns("CEDENTE")
            Me.columnCODICEFISCALECEDENTE = MyBase.Columns("CODICEFISCALECEDENTE")
            Me.columnPARTITAIVACEDENTE = MyBase.Columns("PARTITAIVACEDENTE")
            Me.columnCESSIONARIO = MyBase.Columns("CESSIONARIO")
            Me.columnCODICEFISCALECESSIONARIO = MyBase.Columns("CODICEFISCALECESSIONARIO")
            Me.columnPARTITAIVACESSIONARIO = MyBase.Columns("PARTITAIVACESSIONARIO")
            Me.columnDATA = MyBase.Columns("DATA")
            Me.columnNUMERO = MyBase.Columns("NUMERO")
            Me.columnTOTALEDOC = MyBase.Columns("TOTALEDOC")
            Me.columnNOMEFILEXML = MyBase.Columns("NOMEFILEXML")
            Me.columnVISUALIZZASTAMPA = MyBase.Columns("VISUALIZZASTAMPA")
            Me.columnANNO = MyBase.Columns("ANNO")
            Me.columnMESE = MyBase.Columns("MESE")
            Me.columnFormatoTrasmissione = MyBase.Columns("FormatoTrasmissione")
            Me.columnNTESTATA = MyBase.Columns("NTESTATA")
            Me.columnTipo = MyBase.Columns("Tipo")
            Me.columnPROGRESSIVOINVIO = MyBase.Columns("PROGRESSIVOINVIO")
            Me.columnANNOABACO = MyBase.Columns("ANNOABACO")
            Me.columnNTESTATAABACO = MyBase.Columns("NTESTATAABACO")
            Me.columnRegistrata = MyBase.Columns("Registrata")
            Me.columnLETTO = MyBase.Columns("LETTO")
            Me.columnCONTOTESTATA = MyBase.Columns("CONTOTESTATA")
            Me.columnDETRAIBILETESTATA = MyBase.Columns("DETRAIBILETESTATA")
            Me.columnCONTODESCRIZIONETESTATA = MyBase.Columns("CONTODESCRIZIONETESTATA")
            Me.columnROSSO = MyBase.Columns("ROSSO")
            Me.columnIdSDI = MyBase.Columns("IdSDI")
            Me.columnCOLORE = MyBase.Columns("COLORE")
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Private Sub InitClass()
            Me.columnDATARICEZIONE = New Global.System.Data.DataColumn("DATARICEZIONE", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDATARICEZIONE)
            Me.columnTIPORE = New Global.System.Data.DataColumn("TIPORE", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTIPORE)
            Me.columnCEDENTE = New Global.System.Data.DataColumn("CEDENTE", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCEDENTE)
            Me.columnCODICEFISCALECEDENTE = New Global.System.Data.DataColumn("CODICEFISCALECEDENTE", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCODICEFISCALECEDENTE)
            Me.columnPARTITAIVACEDENTE = New Global.System.Data.DataColumn("PARTITAIVACEDENTE", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnPARTITAIVACEDENTE)
            Me.columnCESSIONARIO = New Global.System.Data.DataColumn("CESSIONARIO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCESSIONARIO)
            Me.columnCODICEFISCALECESSIONARIO = New Global.System.Data.DataColumn("CODICEFISCALECESSIONARIO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCODICEFISCALECESSIONARIO)
            Me.columnPARTITAIVACESSIONARIO = New Global.System.Data.DataColumn("PARTITAIVACESSIONARIO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnPARTITAIVACESSIONARIO)
            Me.columnDATA = New Global.System.Data.DataColumn("DATA", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDATA)
            Me.columnNUMERO = New Global.System.Data.DataColumn("NUMERO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNUMERO)
            Me.columnTOTALEDOC = New Global.System.Data.DataColumn("TOTALEDOC", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTOTALEDOC)
            Me.columnNOMEFILEXML = New Global.System.Data.DataColumn("NOMEFILEXML", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNOMEFILEXML)
            Me.columnVISUALIZZASTAMPA = New Global.System.Data.DataColumn("VISUALIZZASTAMPA", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnVISUALIZZASTAMPA)
            Me.columnANNO = New Global.System.Data.DataColumn("ANNO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnANNO)
            Me.columnMESE = New Global.System.Data.DataColumn("MESE", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMESE)
            Me.columnFormatoTrasmissione = New Global.System.Data.DataColumn("FormatoTrasmissione", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnFormatoTrasmissione)
            Me.columnNTESTATA = New Global.System.Data.DataColumn("NTESTATA", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNTESTATA)
            Me.columnTipo = New Global.System.Data.DataColumn("Tipo", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTipo)
            Me.columnPROGRESSIVOINVIO = New Global.System.Data.DataColumn("PROGRESSIVOINVIO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnPROGRESSIVOINVIO)
            Me.columnANNOABACO = New Global.System.Data.DataColumn("ANNOABACO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnANNOABACO)
            Me.columnNTESTATAABACO = New Global.System.Data.DataColumn("NTESTATAABACO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnNTESTATAABACO)
            Me.columnRegistrata = New Global.System.Data.DataColumn("Registrata", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnRegistrata)
            Me.columnLETTO = New Global.System.Data.DataColumn("LETTO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnLETTO)
            Me.columnCONTOTESTATA = New Global.System.Data.DataColumn("CONTOTESTATA", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCONTOTESTATA)
            Me.columnDETRAIBILETESTATA = New Global.System.Data.DataColumn("DETRAIBILETESTATA", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDETRAIBILETESTATA)
            Me.columnCONTODESCRIZIONETESTATA = New Global.System.Data.DataColumn("CONTODESCRIZIONETESTATA", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCONTODESCRIZIONETESTATA)
            Me.columnROSSO = New Global.System.Data.DataColumn("ROSSO", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnROSSO)
            Me.columnIdSDI = New Global.System.Data.DataColumn("IdSDI", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnIdSDI)
            Me.columnCOLORE = New Global.System.Data.DataColumn("COLORE", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCOLORE)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Function NewTESTATERow() As TESTATERow
            Return CType(Me.NewRow,TESTATERow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New TESTATERow(builder)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(TESTATERow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            RaiseEvent TESTATERowChanged(Me, New TESTATERowChangeEvent(CType(e.Row,TESTATERow), e.Action))
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent TESTATERowChanging(Me, New TESTATERowChangeEvent(CType(e.Row,TESTATERow), e.Action))
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent TESTATERowDeleted(Me, New TESTATERowChangeEvent(CType(e.Row,TESTATERow), e.Action))
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent TESTATERowDeleting(Me, New TESTATERowChangeEvent(CType(e.Row,TESTATERow), e.Action))
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub RemoveTESTATERow(ByVal row As TESTATERow)
            Me.Rows.Remove(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Shared Function GetTypedTableSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
            Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
            Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
            Dim ds As DataSetRicevute = New DataSetRicevute()
            Dim any1 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            Dim any2 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            Dim attribute1 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute2.Name = "tableTypeName"
            attribute2.FixedValue = "TESTATEDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
            If xs.Contains(dsSchema.TargetNamespace) Then
                Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Try 
                    Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                    dsSchema.Write(s1)
                    Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                    Do While schemas.MoveNext
                        schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
                        s2.SetLength(0)
                        schema.Write(s2)
                        If (s1.Length = s2.Length) Then
                            s1.Position = 0
                            s2.Position = 0
                            
                            Do While ((s1.Position <> s1.Length)  _
                                        AndAlso (s1.ReadByte = s2.ReadByte))
                                
                                
                            Loop
                            If (s1.Position = s1.Length) Then
                                Return type
                            End If
                        End If
                        
                    Loop
                Finally
                    If (Not (s1) Is Nothing) Then
                        s1.Close
                    End If
                    If (Not (s2) Is Nothing) Then
                        s2.Close
                    End If
                End Try
            End If
            xs.Add(dsSchema)
            Return type
        End Function
    End Class
    
    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable(),  _
     Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")>  _
    Partial Public Class ELENCORIGHIDataTable
        Inherits Global.System.Data.TypedTableBase(Of ELENCORIGHIRow)
        
        Private columnNTESTATA As Global.System.Data.DataColumn
        
        Private columnNRLINEA As Global.System.Data.DataColumn
        
        Private columndescrizione As Global.System.Data.DataColumn
        
        Private columnQTA As Global.System.Data.DataColumn
        
        Private columnPREZZOTOTALE As Global.System.Data.DataColumn
        
        Private columnALIQUOTAIVA As Global.System.Data.DataColumn
        
        Private columnCONTO As Global.System.Data.DataColumn
        
        Private columnCONTODESCRIZIONE As Global.System.Data.DataColumn
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "ELENCORIGHI"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
    End Class
    
End Class
