''' <summary>
''' All these instances are created together on first use of any member of this module; if one
''' constructor throws, every later access to this module fails too.
''' </summary>
Friend Module UpgradeSupport
      Friend GBasicGBGlobal_definst As New GBasic.GBGlobal() ' Public definition of module GBGlobal
      ''' <summary>
      ''' Each call reads through the one shared instance rather than creating a new one.
      ''' </summary>
      Public ReadOnly Property MyGBasic As GBasic.GGBasic
            Get
                  Return GBasicGBGlobal_definst.GB
            End Get
      End Property
      Friend GDataGDGlobal_definst As New GData.GDGlobal() ' Public definition of module GDGlobal
      Public ReadOnly Property MyGData As GData.GGData
            Get
                  Return GDataGDGlobal_definst.GD
            End Get
      End Property
      Friend GSaleGSLGlobal_definst As New GSale.GSLGlobal() ' Public definition of module GSLGlobal
      Friend GUIGUIGlobal_definst As New GUI.GUIGlobal() ' Public definition of module GUIGlobal
      Friend DallaBexGGCGlobal_definst As New DallaBex.GGCGlobal() ' Public definition of module GGCGlobal
      Friend GTransmissionGTGlobal_definst As New GTransmission.GTGlobal() ' Public definition of module GTGlobal
      Public ReadOnly Property MyGTransmission As GTransmission.GGTransmission
            Get
                  Return GTransmissionGTGlobal_definst.GT
            End Get
      End Property
      Friend GSafeGSGlobal_definst As New GSafe.GSGlobal() ' Public definition of module GSGlobal
      Friend GGPLApplication_definst As New GPLApplication.GGPLApplication() ' Public definition of module GGPLApplication
End Module
