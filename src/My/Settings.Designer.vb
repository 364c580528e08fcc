Option Strict On
Option Explicit On


Namespace My
    
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "17.4.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
#Region "Automatische My.Settings-Speicherfunktion"
#If _MyType = "WindowsForms" Then
    Private Shared addedHandler As Boolean

    Private Shared addedHandlerLockObject As New Object

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
        If My.Application.SaveMySettingsOnExit Then
            My.Settings.Save()
        End If
    End Sub
#End If
#End Region
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                
#If _MyType = "WindowsForms" Then
               If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("HMapDGM_Borders")>  _
        Public Property HMapDGM_BorderLayer() As String
            Get
                Return CType(Me("HMapDGM_BorderLayer"),String)
            End Get
            Set
                Me("HMapDGM_BorderLayer") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("HMapDGM_ContourH")>  _
        Public Property HMapDGM_ContourALayer() As String
            Get
                Return CType(Me("HMapDGM_ContourALayer"),String)
            End Get
            Set
                Me("HMapDGM_ContourALayer") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("HMapDGM_ContourN")>  _
        Public Property HMapDGM_ContourBLayer() As String
            Get
                Return CType(Me("HMapDGM_ContourBLayer"),String)
            End Get
            Set
                Me("HMapDGM_ContourBLayer") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("HMapDGM_Face")>  _
        Public Property HMapDGM_FaceLayer() As String
            Get
                Return CType(Me("HMapDGM_FaceLayer"),String)
            End Get
            Set
                Me("HMapDGM_FaceLayer") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("HMapDGM_ContourT")>  _
        Public Property HMapDGM_ContourTextLayer() As String
            Get
                Return CType(Me("HMapDGM_ContourTextLayer"),String)
            End Get
            Set
                Me("HMapDGM_ContourTextLayer") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("HMapDGM_Slope")>  _
        Public Property HMapDGM_SlopeLayer() As String
            Get
                Return CType(Me("HMapDGM_SlopeLayer"),String)
            End Get
            Set
                Me("HMapDGM_SlopeLayer") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("10")>  _
        Public Property HMapDGM_ContourADist() As Double
            Get
                Return CType(Me("HMapDGM_ContourADist"),Double)
            End Get
            Set
                Me("HMapDGM_ContourADist") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1")>  _
        Public Property HMapDGM_ContourBDist() As Double
            Get
                Return CType(Me("HMapDGM_ContourBDist"),Double)
            End Get
            Set
                Me("HMapDGM_ContourBDist") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("HMapDGM_Grid")>  _
        Public Property HMapDGM_GridLayer() As String
            Get
                Return CType(Me("HMapDGM_GridLayer"),String)
            End Get
            Set
                Me("HMapDGM_GridLayer") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("10")>  _
        Public Property HMapDGM_GridADist() As Double
            Get
                Return CType(Me("HMapDGM_GridADist"),Double)
            End Get
            Set
                Me("HMapDGM_GridADist") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("10")>  _
        Public Property HMapDGM_GridBDist() As Double
            Get
                Return CType(Me("HMapDGM_GridBDist"),Double)
            End Get
            Set
                Me("HMapDGM_GridBDist") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("HMapDGM_Brk3D")>  _
        Public Property HMapDGM_BreakLine3DLayer() As String
            Get
                Return CType(Me("HMapDGM_BreakLine3DLayer"),String)
            End Get
            Set
                Me("HMapDGM_BreakLine3DLayer") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("HMapDGM_Brk2D")>  _
        Public Property HMapDGM_BreakLine2DLayer() As String
            Get
                Return CType(Me("HMapDGM_BreakLine2DLayer"),String)
            End Get
            Set
                Me("HMapDGM_BreakLine2DLayer") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("HMapDGM_BrkContourBreak")>  _
        Public Property HMapDGM_BreakLineContourBreakLayer() As String
            Get
                Return CType(Me("HMapDGM_BreakLineContourBreakLayer"),String)
            End Get
            Set
                Me("HMapDGM_BreakLineContourBreakLayer") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("HMapDGM_CivObj")>  _
        Public Property HMapDGM_CivObjLayer() As String
            Get
                Return CType(Me("HMapDGM_CivObjLayer"),String)
            End Get
            Set
                Me("HMapDGM_CivObjLayer") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property HMapDGM_BorderBreakLines() As Boolean
            Get
                Return CType(Me("HMapDGM_BorderBreakLines"),Boolean)
            End Get
            Set
                Me("HMapDGM_BorderBreakLines") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("3")>  _
        Public Property HMapDGM_SlopeArrowSize() As Double
            Get
                Return CType(Me("HMapDGM_SlopeArrowSize"),Double)
            End Get
            Set
                Me("HMapDGM_SlopeArrowSize") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("4")>  _
        Public Property HMapDGM_BorderLayerColor() As Short
            Get
                Return CType(Me("HMapDGM_BorderLayerColor"),Short)
            End Get
            Set
                Me("HMapDGM_BorderLayerColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("40")>  _
        Public Property HMapDGM_ContourALayerColor() As Short
            Get
                Return CType(Me("HMapDGM_ContourALayerColor"),Short)
            End Get
            Set
                Me("HMapDGM_ContourALayerColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("44")>  _
        Public Property HMapDGM_ContourBLayerColor() As Short
            Get
                Return CType(Me("HMapDGM_ContourBLayerColor"),Short)
            End Get
            Set
                Me("HMapDGM_ContourBLayerColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("7")>  _
        Public Property HMapDGM_ContourTextLayerColor() As Short
            Get
                Return CType(Me("HMapDGM_ContourTextLayerColor"),Short)
            End Get
            Set
                Me("HMapDGM_ContourTextLayerColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("150")>  _
        Public Property HMapDGM_FaceLayerColor() As Short
            Get
                Return CType(Me("HMapDGM_FaceLayerColor"),Short)
            End Get
            Set
                Me("HMapDGM_FaceLayerColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("10")>  _
        Public Property HMapDGM_SlopeLayerColor() As Short
            Get
                Return CType(Me("HMapDGM_SlopeLayerColor"),Short)
            End Get
            Set
                Me("HMapDGM_SlopeLayerColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("145")>  _
        Public Property HMapDGM_GridLayerColor() As Short
            Get
                Return CType(Me("HMapDGM_GridLayerColor"),Short)
            End Get
            Set
                Me("HMapDGM_GridLayerColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("1.8")>  _
        Public Property HMapDGM_ContourTextSize() As Double
            Get
                Return CType(Me("HMapDGM_ContourTextSize"),Double)
            End Get
            Set
                Me("HMapDGM_ContourTextSize") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0.1")>  _
        Public Property HMapDGM_MidOrdDist() As Double
            Get
                Return CType(Me("HMapDGM_MidOrdDist"),Double)
            End Get
            Set
                Me("HMapDGM_MidOrdDist") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property HMapDGM_BreakLineCrossAllowed() As Boolean
            Get
                Return CType(Me("HMapDGM_BreakLineCrossAllowed"),Boolean)
            End Get
            Set
                Me("HMapDGM_BreakLineCrossAllowed") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("-999")>  _
        Public Property HMapDGM_MinHeight() As Double
            Get
                Return CType(Me("HMapDGM_MinHeight"),Double)
            End Get
            Set
                Me("HMapDGM_MinHeight") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("HMapDGM_ContourL")>  _
        Public Property HMapDGM_ContourTextLineLayer() As String
            Get
                Return CType(Me("HMapDGM_ContourTextLineLayer"),String)
            End Get
            Set
                Me("HMapDGM_ContourTextLineLayer") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("253")>  _
        Public Property HMapDGM_ContourTextLineLayerColor() As Short
            Get
                Return CType(Me("HMapDGM_ContourTextLineLayerColor"),Short)
            End Get
            Set
                Me("HMapDGM_ContourTextLineLayerColor") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property HMapDGM_BoundaryShow() As Boolean
            Get
                Return CType(Me("HMapDGM_BoundaryShow"),Boolean)
            End Get
            Set
                Me("HMapDGM_BoundaryShow") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property HMapDGM_ContourShow() As Boolean
            Get
                Return CType(Me("HMapDGM_ContourShow"),Boolean)
            End Get
            Set
                Me("HMapDGM_ContourShow") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property HMapDGM_ContourSmooth() As Boolean
            Get
                Return CType(Me("HMapDGM_ContourSmooth"),Boolean)
            End Get
            Set
                Me("HMapDGM_ContourSmooth") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property HMapDGM_FaceShow() As Boolean
            Get
                Return CType(Me("HMapDGM_FaceShow"),Boolean)
            End Get
            Set
                Me("HMapDGM_FaceShow") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property HMapDGM_GridShow() As Boolean
            Get
                Return CType(Me("HMapDGM_GridShow"),Boolean)
            End Get
            Set
                Me("HMapDGM_GridShow") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property HMapDGM_SlopeShow() As Boolean
            Get
                Return CType(Me("HMapDGM_SlopeShow"),Boolean)
            End Get
            Set
                Me("HMapDGM_SlopeShow") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property HMapDGM_ContourBreaklineCalc() As Boolean
            Get
                Return CType(Me("HMapDGM_ContourBreaklineCalc"),Boolean)
            End Get
            Set
                Me("HMapDGM_ContourBreaklineCalc") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property HMapDGM_ContourLabelPrefix() As String
            Get
                Return CType(Me("HMapDGM_ContourLabelPrefix"),String)
            End Get
            Set
                Me("HMapDGM_ContourLabelPrefix") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("m")>  _
        Public Property HMapDGM_ContourLabelSuffix() As String
            Get
                Return CType(Me("HMapDGM_ContourLabelSuffix"),String)
            End Get
            Set
                Me("HMapDGM_ContourLabelSuffix") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("2")>  _
        Public Property HMapDGM_ContourDezPlaces() As Integer
            Get
                Return CType(Me("HMapDGM_ContourDezPlaces"),Integer)
            End Get
            Set
                Me("HMapDGM_ContourDezPlaces") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("HMapDGM_Brk2D")>  _
        Public Property HMapDGM_BreakLine2DCreateLayer() As String
            Get
                Return CType(Me("HMapDGM_BreakLine2DCreateLayer"),String)
            End Get
            Set
                Me("HMapDGM_BreakLine2DCreateLayer") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("HMapDGM_Brk3D")>  _
        Public Property HMapDGM_BreakLine3DCreateLayer() As String
            Get
                Return CType(Me("HMapDGM_BreakLine3DCreateLayer"),String)
            End Get
            Set
                Me("HMapDGM_BreakLine3DCreateLayer") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("HMapDGM_BrkContourBreak")>  _
        Public Property HMapDGM_BreakLineContourBreakCreateLayer() As String
            Get
                Return CType(Me("HMapDGM_BreakLineContourBreakCreateLayer"),String)
            End Get
            Set
                Me("HMapDGM_BreakLineContourBreakCreateLayer") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property HMapDGM_AskForCriticalUpdate() As Boolean
            Get
                Return CType(Me("HMapDGM_AskForCriticalUpdate"),Boolean)
            End Get
            Set
                Me("HMapDGM_AskForCriticalUpdate") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property HMapDGMV2_StyleImportLastDwg() As String
            Get
                Return CType(Me("HMapDGMV2_StyleImportLastDwg"),String)
            End Get
            Set
                Me("HMapDGMV2_StyleImportLastDwg") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("HMapSite")>  _
        Public Property HMapDGMV2_SiteNameDefault() As String
            Get
                Return CType(Me("HMapDGMV2_SiteNameDefault"),String)
            End Get
            Set
                Me("HMapDGMV2_SiteNameDefault") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("AC")>  _
        Public Property HMapDGMV2_AlignmentNameDefault() As String
            Get
                Return CType(Me("HMapDGMV2_AlignmentNameDefault"),String)
            End Get
            Set
                Me("HMapDGMV2_AlignmentNameDefault") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("LS")>  _
        Public Property HMapDGMV2_ProfileNameDefault() As String
            Get
                Return CType(Me("HMapDGMV2_ProfileNameDefault"),String)
            End Get
            Set
                Me("HMapDGMV2_ProfileNameDefault") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("LSV")>  _
        Public Property HMapDGMV2_ProfileViewNameDefault() As String
            Get
                Return CType(Me("HMapDGMV2_ProfileViewNameDefault"),String)
            End Get
            Set
                Me("HMapDGMV2_ProfileViewNameDefault") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("P_AL_QU_QUGR_B_LP$_____$QuerprofilLinienGruppe")>  _
        Public Property HMapDGMV2_SectionGroupLayerName() As String
            Get
                Return CType(Me("HMapDGMV2_SectionGroupLayerName"),String)
            End Get
            Set
                Me("HMapDGMV2_SectionGroupLayerName") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("P_AL_AL_PR_L_B_LP$_____$")>  _
        Public Property HMapDGMV2_ProfileLayerNameDefault() As String
            Get
                Return CType(Me("HMapDGMV2_ProfileLayerNameDefault"),String)
            End Get
            Set
                Me("HMapDGMV2_ProfileLayerNameDefault") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("QP")>  _
        Public Property HMapDGMV2_SamplelineNameDefault() As String
            Get
                Return CType(Me("HMapDGMV2_SamplelineNameDefault"),String)
            End Get
            Set
                Me("HMapDGMV2_SamplelineNameDefault") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("QPV")>  _
        Public Property HMapDGMV2_SectionViewNameDefault() As String
            Get
                Return CType(Me("HMapDGMV2_SectionViewNameDefault"),String)
            End Get
            Set
                Me("HMapDGMV2_SectionViewNameDefault") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("P_AL_QU_QUPV_B_LP$_____$QuerProfil")>  _
        Public Property HMapDGMV2_SectionViewLayerName() As String
            Get
                Return CType(Me("HMapDGMV2_SectionViewLayerName"),String)
            End Get
            Set
                Me("HMapDGMV2_SectionViewLayerName") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property HMapDGM_IgnoreZ0() As Boolean
            Get
                Return CType(Me("HMapDGM_IgnoreZ0"),Boolean)
            End Get
            Set
                Me("HMapDGM_IgnoreZ0") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.TORTERIO.HMap.My.MySettings
            Get
                Return Global.TORTERIO.HMap.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
