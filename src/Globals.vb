''' <summary>
''' The enums the searches take. Each value is the id of the matching row in the Display... tables
''' of AmazonWebServices3, so a drop-down's selected id converts straight to the enum.
''' </summary>
Public Module Globals

    ''' <summary>Ids of DisplaySearchTypes.</summary>
    Public Enum AmazonSearchType
        Lite = 1
        Heavy = 2
    End Enum

    ''' <summary>Ids of DisplayProductLine. Travel and WirelessPhones are in no table.</summary>
    Public Enum AmazonProductLine
        AllProducts = 1
        Apparel = 2
        Baby = 3
        Books = 4
        Photo = 5
        Classical = 6
        PcHardware = 7
        VideoGames = 8
        DVD = 9
        Electronics = 10
        Garden = 11
        Kitchen = 12
        Magazines = 13
        OfficeProducts = 14
        Music = 15
        Software = 16
        Toys = 17
        ToolsAndHardware = 18
        VHS = 20
        Travel = 21
        WirelessPhones = 22
    End Enum

    ''' <summary>Ids of DisplayMusicProductLine.</summary>
    Public Enum AmazonMusicProductLine
        Classical = 6
        Music = 15
    End Enum

    ''' <summary>Ids of DisplayVideoProductLine.</summary>
    Public Enum AmazonVideoProductLine
        DVD = 9
        VHS = 20
        Video = 100
    End Enum

    ''' <summary>Ids of DisplayManufacturerProductLine.</summary>
    Public Enum AmazonManufacturerProductLine
        Photo = 5
        PcHardware = 7
        VideoGames = 8
        Electronics = 10
        Kitchen = 12
        Software = 16
    End Enum

End Module
