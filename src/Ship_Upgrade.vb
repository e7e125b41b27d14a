''' <summary>
''' Every code field starts at 0, so a new part is an Engine of Material 0 until set.
''' </summary>
Public Class Ship_Upgrade
    Public Name As String = ""
    ''' <summary>
    ''' Cost and the other numeric stats start at 1 rather than 0, so an unset stat still holds 1.
    ''' </summary>
    Public Cost As Single = 1
    'Type 0 = Engine, Type 1 = Shield, Type 2 = Gun
    Public Type As Integer = 0
    'Material: the ore (an index of DataBase.OresINDEX) it costs
    Public Material As Integer = 0
    'How much of that ore it costs
    Public MaterialCost As Integer = 0
    'Number of uses before repairs are needed on part, only for things other than Engines
    Public Uses As Integer = 1
    'Rate of Fuel Consumption
    Public Consumption As Single = 1
    'Storage Capacity for fuel
    Public FuelMax As Single = 1
    'Type of Fuel it uses
    Public FuelType As Integer = 0
    'Type of engine it requires to run - specifcly for Engine type (and Upper tier Gun and tier 3 Tech)
    Public EngineReq As Integer = 0
    'Speed Boost (Engines)
    Public Speed As Single = 1
    'Fuel Saver (Engines)
    Public Gainz As Single = 1
    'Power Boost
    Public Power As Single = 1
    'Base Damage for guns / Release energy for shields
    Public Damage As Single = 1
End Class
