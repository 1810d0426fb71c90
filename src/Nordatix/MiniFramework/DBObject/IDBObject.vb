Imports Nordatix.MiniFramework.Windows.Forms
Imports Nordatix.MiniFramework.Data

Namespace Nordatix.MiniFramework.DBObject

   Public Enum FormAction As Integer
      INSERT = 0
      UPDATE = 1
      DELETE = 2
   End Enum

   ''' <summary>
   ''' Permette la gestione 
   ''' -Standard degli oggetti legati al db
   ''' -Recupero/Aggiornamente dei valori degli oggetti collegati alle form_maschere
   ''' </summary>
   ''' <remarks></remarks>
   Public Interface IDBObject

#Region "Members"
      Inherits IFormattable
      ''' <summary>Restituisce o inserisce la chiave primaria dell`oggetto</summary>
      Property PrimaryKeyValue() As Long
      ''' <summary>Restituisce il nome della chiave primaria</summary>
      ReadOnly Property PrimaryKeyName() As String

      ''' <summary>Restituisce il nome della tabella dell'oggetto legata al database</summary>
      ReadOnly Property MappingDbTableName() As String

#End Region


#Region "DB Methods"
      ''' <summary>
      ''' Recupera il corretto Campo che rappresenta l'oggetto all'interno del database
      ''' Es: dbField per utenti è username
      ''' </summary>
      ReadOnly Property DescrSqlFieldName As String

      Property Upload_path As String


      ''' <summary>Carica nell'oggetto i parametri del record selezionato</summary>
      Sub Fetch()
      Sub Fetch(dr As System.Data.DataRow)
      Sub Fetch(ctrls As System.Windows.Forms.Control.ControlCollection, dbprefix As String, NumNameCharsBeforePrefexToExclude As Integer)
      Sub Load(ID As Long)

      ''' <summary>Salva l'oggetto all'interno del database (UPDATE or INSERT)</summary>
      Function Save() As Boolean

      ''' <summary>Cancella un record all'interno del database</summary>
      Function Delete(ID As Long, ByVal showMsgBox As Boolean) As Boolean

      Function LoadDuplicati(ByVal action As FormAction, ByVal objdb As IDataBase) As System.Data.DataTable

#End Region


#Region "NOT DB Method"
      ''' <summary>Torna vero o falso in base al fatto che l'oggetto abbia o meno dei valori legati</summary>
      Function IsEmpty() As Boolean

#End Region

#Region "Metodi di Recupero Dei valori degli oggetti e ComboBox"
      ''' <summary>
      ''' Ritorno la query ed il dataset utilizzato nella popolazione della combo.
      ''' Serve ad esempio, per filtrare le categorie picture visibili sui suoi vari rendering.
      ''' </summary>
      ''' <param name="objdb">IDataBase</param>
      ''' <returns>DataSet</returns>
      Function GetDsForComboBox(ByVal objdb As IDataBase) As System.Data.DataSet

      ''' <summary>
      ''' Ritorno la query ed il dataset utilizzato nella popolazione della combo.
      ''' Serve ad esempio, per filtrare le categorie picture visibili sui suoi vari rendering.
      ''' </summary>
      ''' <param name="strWhere">string</param>
      ''' <param name="strOrderBy">string</param>
      ''' <param name="objdb">IDataBase</param>
      ''' <returns>DataSet</returns>
      Function GetDsForComboBox(ByVal strWhere As String, ByVal strOrderBy As String, ByVal objdb As IDataBase) As System.Data.DataSet

      ''' <summary>
      ''' Popola una combo, 
      ''' La query utilizzata per popolare la combo può essere modificata, tramite l'utilizzo
      ''' di GetQueryForComboBOx e SetQueryForComboBOx
      ''' </summary>
      ''' <param name="cmb">ComboBox</param>
      Sub PopolateComboBox(ByVal cmb As System.Windows.Forms.ComboBox, ByVal objdb As IDataBase)

      Sub PopolateComboBox(ByVal cmb As System.Windows.Forms.ComboBox, ByVal useListOfObject As Boolean, ByVal objdb As IDataBase)

      ''' <summary>
      ''' Imposta la query (di default select * from tablemap)
      ''' utilizzata per popolare la combo
      ''' </summary>
      ''' <returns>String</returns>
      Function GetQueryForComboBox() As String


      ''' <summary>
      ''' Imposta la query (di default select * from tablemap)
      ''' utilizzata per popolare la combo
      ''' </summary>
      ''' <returns>String</returns>
      Function GetQueryForComboBox(ByVal strWhere As String) As String

      Function GetQueryForComboBox(ByVal strWhere As String, ByVal strOrderBy As String) As String

      ''' <summary>
      ''' Recupera il valore di una proprietà o di una variabile privata dato il nome usando la REFLECTION
      ''' </summary>
      ''' <param name="obj">Oggetto</param>
      ''' <param name="FieldName">String</param>
      Function GetObjectPropertyValueByReflection(ByVal obj As Object, ByVal FieldName As String) As Object

      Function GetObjectPropertyValueByReflection(ByVal obj As Object, ByVal FieldName As String, ByVal flags As System.Reflection.BindingFlags) As Object

      ''' <summary>
      ''' Imposta il valore di una variabile dato il nome usando la REFLECTION
      ''' </summary>
      ''' <param name="obj">Oggetto</param>
      ''' <param name="FieldName">String</param>
      ''' <param name="FieldValue">String</param>
      Sub SetObjectFieldValueByReflection(ByVal obj As Object, ByVal FieldName As String, ByVal FieldValue As String)


      ''' <summary>
      ''' permette di settare proprieta' tramite refelction
      ''' </summary>
      ''' <param name="obj">Oggetto</param>
      ''' <param name="FieldName">String</param>
      ''' <param name="FieldValue">String</param>
      Sub SetObjectPropertyValueByReflection(ByVal obj As Object, ByVal FieldName As String, ByVal FieldValue As String)


      ''' <summary>
      ''' Recupera tutti i valori dei control, e li inserisce nelle propieta dell`oggetto 
      ''' </summary>
      ''' <param name="controlsColl">ControlCollection</param>
      ''' <param name="dbprefix">string</param>
      Sub FetchObjectPropertiesByControlsValues(ByVal controlsColl As System.Windows.Forms.Control.ControlCollection, ByVal dbprefix As String, ByVal NumNameCharsBeforePrefexToExclude As Integer)

      Sub FetchObjectPropertiesByControlsValues(ByVal controlsColl As System.Windows.Forms.Control.ControlCollection, ByVal dbprefix As String, ByVal NumNameCharsBeforePrefexToExclude As Integer, ByVal flags As System.Reflection.BindingFlags)

#End Region

#Region "Gestione dei Form Nuovo e di Edit"
      Function OpenForm(ByVal ID As Long) As BaseForm
      Function OpenForm(ByVal ID As Long, ByVal MdiParent As System.Windows.Forms.Form) As BaseForm

      Function OpenForm(ByVal ID As Long, ByVal MdiParent As System.Windows.Forms.Form, ByVal ds As DataSet) As BaseForm


      ''' <summary>
      ''' Ritorna un form già svura e già compilato passandogli l'id che deve caricare
      ''' </summary>
      ''' <param name="ID">Long</param>
      ''' <param name="showDialog">bool</param>
      Function OpenForm(ByVal ID As Long, ByVal MdiParent As System.Windows.Forms.Form, ByVal ds As DataSet, ByVal showDialog As Boolean, ByVal openFrm As Boolean) As BaseForm

      ''' <summary>
      ''' Ritorna un form già svura e già compilato passandogli l'id che deve caricare
      ''' </summary>
      ''' <param name="ID">Long</param>
      ''' <param name="showDialog">bool</param>
      ''' <param name="formClosedEventHandler">FormClosedEventHandler</param>
      Function OpenForm(ByVal ID As Long, ByVal MdiParent As System.Windows.Forms.Form, ByVal ds As DataSet, ByVal showDialog As Boolean, ByVal openFrm As Boolean, ByVal formClosedEventHandler As System.Windows.Forms.FormClosedEventHandler) As BaseForm

#End Region

   End Interface

End Namespace
