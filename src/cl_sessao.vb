''' <summary>
''' Holds the state of the current session. That covers the user's id, name and level, the
''' connection string, the licence and demo flags, the SQL server, user, password and database, the
''' ini file, sector access, and the company in use with its name. Every property simply reads or
''' writes its private field, with no checks or side effects, so consumers such as Cl_Dados see
''' exactly the last value set.
''' </summary>
Public Class cl_sessao
    Private myUserId As String = String.Empty
    Private myUserName As String = String.Empty
    Private myUserNivel As Integer = 0
    Private myConnectionString As String = String.Empty
    ''' <summary>
    ''' It starts unlicensed.
    ''' </summary>
    Private myLicenciado As Boolean = False
    ''' <summary>
    ''' It starts as a demo version until a caller sets VersaoDemo to False.
    ''' </summary>
    Private myVersaoDemo As Boolean = True
    Private myServidor As String = String.Empty
    Private mySqlUser As String = String.Empty
    Private mySqlPassword As String = String.Empty
    Private myNomeBaseDados As String = String.Empty
    Private myFicheiroIni As String = String.Empty
    Private myAcessoSectores As String = String.Empty
    Private myEmpresa As String = String.Empty
    Private myEmpresa_Nome As String = String.Empty


    Public Property User_Id() As String
        Get
            User_Id = myUserId
        End Get
        Set(ByVal value As String)
            myUserId = value
        End Set
    End Property
    Public Property User_Name() As String
        Get
            User_Name = myUserName
        End Get
        Set(ByVal value As String)
            myUserName = value
        End Set
    End Property
    Public Property User_Nivel() As Integer
        Get
            User_Nivel = myUserNivel
        End Get
        Set(ByVal value As Integer)
            myUserNivel = value
        End Set
    End Property
    ''' <summary>
    ''' Cl_Dados passes this string to every query. It is empty until assigned, so it has to be set
    ''' before any data call.
    ''' </summary>
    Public Property ConnectionString() As String
        Get
            ConnectionString = myConnectionString
        End Get
        Set(ByVal value As String)
            myConnectionString = value
        End Set
    End Property
    Public Property Licenciado() As Boolean
        Get
            Licenciado = myLicenciado
        End Get
        Set(ByVal value As Boolean)
            myLicenciado = value
        End Set
    End Property

    Public Property VersaoDemo() As Boolean
        Get
            VersaoDemo = myVersaoDemo
        End Get
        Set(ByVal value As Boolean)
            myVersaoDemo = value

        End Set
    End Property
    Public Property Servidor() As String
        Get
            Servidor = myServidor
        End Get
        Set(ByVal value As String)
            myServidor = value
        End Set
    End Property
    Public Property NomeBaseDados() As String
        Get
            NomeBaseDados = myNomeBaseDados
        End Get
        Set(ByVal value As String)
            myNomeBaseDados = value
        End Set
    End Property


    Public Property SqlUser() As String
        Get
            SqlUser = mySqlUser
        End Get
        Set(ByVal value As String)
            mySqlUser = value
        End Set
    End Property
    Public Property SqlPassword() As String
        Get
            SqlPassword = mySqlPassword
        End Get
        Set(ByVal value As String)
            mySqlPassword = value
        End Set
    End Property

    Public Property FicheiroIni() As String
        Get
            FicheiroIni = myFicheiroIni
        End Get
        Set(ByVal value As String)
            myFicheiroIni = value
        End Set
    End Property

    Public Property AcessoSectores() As String
        Get
            AcessoSectores = myAcessoSectores
        End Get
        Set(ByVal value As String)
            myAcessoSectores = value
        End Set
    End Property

    ''' <summary>
    ''' Empresa_Uso and Empresa_Uso_Nome are stored in myEmpresa and myEmpresa_Nome, fields whose
    ''' names differ from the properties.
    ''' </summary>
    Public Property Empresa_Uso() As String
        Get
            Empresa_Uso = myEmpresa
        End Get
        Set(ByVal value As String)
            myEmpresa = value
        End Set
    End Property
    Public Property Empresa_Uso_Nome() As String
        Get
            Empresa_Uso_Nome = myEmpresa_Nome
        End Get
        Set(ByVal value As String)
            myEmpresa_Nome = value
        End Set
    End Property

End Class
