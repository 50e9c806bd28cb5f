' Stand-in for the host's interface IDirectPlanningPlugin_V2: it lives here, as its
' Controler_Configuration takes the plug-in's own settings class.
Namespace Global.Interfaces

    Public Interface IDirectPlanningPlugin_V2
        ReadOnly Property DateLimiteMin As Date
        ReadOnly Property DateLimiteMax As Date
        Function Controler_Configuration(p_oXMLConfig As Plugin_DP_Dranozo_02.claXMLConfigPlugin_Dranozo02) As Boolean
    End Interface

End Namespace
