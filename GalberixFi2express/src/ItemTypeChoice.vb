' Defines a serializable enumeration of 48 item kinds, numbered 0 to 47 in the alphabetical order
' of their names.
Option Strict Off
Option Explicit On

Imports System.Xml.Serialization

''' <summary>
''' Serializable lets the enum take part in runtime serialization, and GeneratedCode marks it as
''' output of the xsd tool.
''' </summary>
<System.Serializable(),
 System.CodeDom.Compiler.GeneratedCode("xsd", "2.0.50727.1432")>
Public Enum ItemTypeChoice As Integer

    ''' <summary>
    ''' There are no XmlEnum attributes, so XmlSerializer writes each member by its exact name, and
    ''' renaming one changes the XML.
    ''' </summary>
    fi23dpropertyspace = 0

    fi2activity = 1

    fi2activityarea = 2

    fi2activityevent = 3

    fi2activityperf = 4

    fi2activityplan = 5

    fi2activityspace = 6

    fi2assessmentunit = 7

    fi2businessidea = 8

    fi2cadestrialbuilding = 9

    fi2constructcomplex = 10

    fi2descr = 11

    fi2element = 12

    fi2elementcomponent = 13

    fi2employmentcontract = 14

    fi2equipment = 15

    fi2facilityuse = 16

    fi2floor = 17

    fi2function = 18

    fi2goal = 19

    fi2hierarchy = 20

    fi2indicator = 21

    fi2indicatorclass = 22

    fi2indicatortype = 23

    fi2leasecontract = 24

    fi2method = 25

    fi2missiondescr = 26

    fi2organization = 27

    fi2orgpartner = 28

    fi2outcomemeasure = 29

    fi2process = 30

    fi2processinstance = 31

    fi2property = 32

    fi2propertycontract = 33

    fi2propertyowner = 34

    fi2purchcontract = 35

    fi2qualification = 36

    fi2resourcerecipe = 37

    fi2resuserate = 38

    fi2salecontract = 39

    fi2space = 40

    fi2spatisystem = 41

    fi2strategy = 42

    fi2structure = 43

    fi2task = 44

    fi2user = 45

    fi2valueunit = 46

    ''' <summary>
    ''' Adding a new member after this one keeps the existing numbers; inserting one in alphabetical
    ''' order would shift every later value.
    ''' </summary>
    fi2vision = 47
End Enum
