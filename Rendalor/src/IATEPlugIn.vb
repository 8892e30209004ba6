''' <summary>
''' A plug-in the test executive loads from DirTestLibrary\Plugins\ for a menu item named in the
''' GlobalXML file. The executive hands over its database adapter and then calls Run.
''' </summary>
Public Interface IATEPlugIn
    Property DatabaseAdapter As DatabaseLibrary.Adapter
    Sub Run()
End Interface
