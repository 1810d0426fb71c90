Option Strict On
Option Explicit On


Namespace Properties
    
    '''<summary>
    '''  Classe di risorse fortemente tipizzata per la ricerca di stringhe localizzate e così via.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class Resources2
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        Friend Sub New()
            MyBase.New()
        End Sub
        
        '''<summary>
        '''  Restituisce l'istanza di ResourceManager nella cache utilizzata da questa classe.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager(StringDecoder.cr("TQB5AFMAcQBsAC4ARABhAHQAYQAuAE0AeQBTAHEAbABDAGwAaQBlAG4AdAAuAFMAbwB1AHIAYwBlAC4AUgBlAHMAbwB1AHIAYwBlAHMA"), GetType(Resources2).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Esegue l'override della proprietà CurrentUICulture del thread corrente per tutte le
        '''  ricerche di risorse eseguite utilizzando questa classe di risorse fortemente tipizzata.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        Friend Shared ReadOnly Property LookupString01() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("QQBkAGEAcAB0AGUAcgBJAHMATgB1AGwAbAA="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString02() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("QQBkAGEAcAB0AGUAcgBTAGUAbABlAGMAdABJAHMATgB1AGwAbAA="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString03() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("QgBhAGQAVgBlAHIAcwBpAG8AbgBGAG8AcgBtAGEAdAA="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString04() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr(""), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString05() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr(""), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString06() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr(""), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString07() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr(""), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString08() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("QwBCAE0AdQBsAHQAaQBUAGEAYgBsAGUATgBvAHQAUwB1AHAAcABvAHIAdABlAGQA"), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString09() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("QwBCAE4AbwBLAGUAeQBDAG8AbAB1AG0AbgA="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString10() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("QwBoAGEAbwBzAE4AbwB0AFMAdQBwAHAAbwByAHQAZQBkAA=="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString11() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("QwBvAG0AbQBhAG4AZABUAGUAeAB0AE4AbwB0AEkAbgBpAHQAaQBhAGwAaQB6AGUAZAA="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString12() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr(""), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString13() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("QwBvAG4AbgBlAGMAdABpAG8AbgBCAHIAbwBrAGUAbgA="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString14() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("QwBvAG4AbgBlAGMAdABpAG8AbgBNAHUAcwB0AEIAZQBPAHAAZQBuAA=="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString15() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("QwBvAG4AbgBlAGMAdABpAG8AbgBOAG8AdABPAHAAZQBuAA=="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString16() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("QwBvAG4AbgBlAGMAdABpAG8AbgBOAG8AdABTAGUAdAA="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString17() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("QwBvAHUAbgB0AEMAYQBuAG4AbwB0AEIAZQBOAGUAZwBhAHQAaQB2AGUA"), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString18() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("QwBTAE4AbwBTAGUAdABMAGUAbgBnAHQAaAA="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString19() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("RABhAHQAYQBSAGUAYQBkAGUAcgBPAHAAZQBuAA=="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString20() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("RQByAHIAbwByAEMAcgBlAGEAdABpAG4AZwBTAG8AYwBrAGUAdAA="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString21() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("RgByAG8AbQBBAG4AZABMAGUAbgBnAHQAaABUAG8AbwBCAGkAZwA="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString22() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr(""), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString23() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("SABhAHIAZABQAHIAbwBjAFEAdQBlAHIAeQA="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString24() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("SQBtAHAAcgBvAHAAZQByAFYAYQBsAHUAZQBGAG8AcgBtAGEAdAA="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString25() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("SQBuAGMAbwByAHIAZQBjAHQAVAByAGEAbgBzAG0AaQBzAHMAaQBvAG4A"), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString26() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("SQBuAGQAZQB4AEEAbgBkAEwAZQBuAGcAdABoAFQAbwBvAEIAaQBnAA=="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString27() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("SQBuAGQAZQB4AE0AdQBzAHQAQgBlAFYAYQBsAGkAZAA="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString28() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("SQBuAHYAYQBsAGkAZABQAHIAbwBjAE4AYQBtAGUA"), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString29() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr(""), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString30() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("SwBlAHkAdwBvAHIAZABOAG8AdABTAHUAcABwAG8AcgB0AGUAZAA="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString31() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("TQBpAHgAaQBuAGcAVQBwAGQAYQB0AGUAZABSAG8AdwBTAG8AdQByAGMAZQA="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString32() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr(""), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString33() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr(""), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString34() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr(""), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString35() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr(""), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString36() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr(""), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString37() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr(""), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString38() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr(""), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString39() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("UABhAHIAYQBtAGUAdABlAHIAQQBsAHIAZQBhAGQAeQBEAGUAZgBpAG4AZQBkAA=="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString40() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr(""), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString41() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr(""), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString42() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("UABhAHIAYQBtAGUAdABlAHIASQBzAEkAbgB2AGEAbABpAGQA"), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString43() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("UABhAHIAYQBtAGUAdABlAHIATQB1AHMAdABCAGUARABlAGYAaQBuAGUAZAA="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString44() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr(""), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString45() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr(""), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString46() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr(""), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString47() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("UABlAHIAZgBNAG8AbgBIAGEAcgBkAFAAcgBvAGMASABlAGwAcAA="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString48() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("UABlAHIAZgBNAG8AbgBIAGEAcgBkAFAAcgBvAGMATgBhAG0AZQA="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString49() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("UABlAHIAZgBNAG8AbgBTAG8AZgB0AFAAcgBvAGMASABlAGwAcAA="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString50() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("UABlAHIAZgBNAG8AbgBTAG8AZgB0AFAAcgBvAGMATgBhAG0AZQA="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString51() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("UAByAG8AYwBBAG4AZABGAHUAbgBjAFMAYQBtAGUATgBhAG0AZQA="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString52() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("UQB1AGUAcgB5AFQAbwBvAEwAYQByAGcAZQA="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString53() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("UgBlAGEAZABGAHIAbwBtAFMAdAByAGUAYQBtAEYAYQBpAGwAZQBkAA=="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString54() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr(""), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString55() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("UwBvAGYAdABQAHIAbwBjAFEAdQBlAHIAeQA="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString56() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("UwBQAE4AbwB0AFMAdQBwAHAAbwByAHQAZQBkAA=="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString57() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("UwB0AHIAZQBhAG0AQQBsAHIAZQBhAGQAeQBDAGwAbwBzAGUAZAA="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString58() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr(""), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString59() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr(""), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString60() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("VABpAG0AZQBvAHUAdAA="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString61() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("VABpAG0AZQBvAHUAdABHAGUAdAB0AGkAbgBnAEMAbwBuAG4AZQBjAHQAaQBvAG4A"), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString62() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("VQBuAGEAYgBsAGUAVABvAEMAbwBuAG4AZQBjAHQAVABvAEgAbwBzAHQA"), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString63() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("VQBuAGEAYgBsAGUAVABvAEUAeABlAGMAdQB0AGUAUwBQAA=="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString64() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("VQBuAGEAYgBsAGUAVABvAFAAYQByAHMAZQBGAEsA"), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString65() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("VQBuAGEAYgBsAGUAVABvAFIAZQB0AHIAaQBlAHYAZQBTAFAAcgBvAGMARABhAHQAYQA="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString66() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("VQBuAGkAeABTAG8AYwBrAGUAdABzAE4AbwB0AFMAdQBwAHAAbwByAHQAZQBkAA=="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString67() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("VwByAGkAdABlAFQAbwBTAHQAcgBlAGEAbQBGAGEAaQBsAGUAZAA="), resourceCulture)
            End Get
        End Property
        
        Friend Shared ReadOnly Property LookupString68() As String
            Get
                Return ResourceManager.GetString(StringDecoder.cr("VwByAG8AbgBnAFAAYQByAGEAbQBlAHQAZQByAE4AYQBtAGUA"), resourceCulture)
            End Get
        End Property
    End Class
End Namespace
