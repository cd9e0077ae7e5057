''' <summary>
''' Gathers string constants grouped by shared prefixes such as Updater, VELVOVOLite, RepositorySSH,
''' RepositoryMysql, ClientUpdate, UpdaterGenerator and Current. Most values repeat their constant's
''' name, but several differ. Code that matches entries by text must therefore use the value, and
''' changing a value changes which entry is matched even if the constant's name stays the same.
''' </summary>
Public Module Ini

    Public Const Version = "Version"

    ''' <summary>
    ''' Name and value differ here: LastUser holds "DernierUtilisateur" and UserPwd holds
    ''' "UserPass", so a lookup by text must use those values.
    ''' </summary>
    Public Const LastUser = "DernierUtilisateur"
    Public Const Remember = "RememberMe"
    Public Const AutoLog = "AutoLogin"
    Public Const UserPwd = "UserPass"

    Public Const IP = "IP"
    Public Const DBUserName = "DBUserName"
    ''' <summary>
    ''' Every constant whose name ends in Pwd has a value ending in Pass instead, as with
    ''' "DBUserPass" here.
    ''' </summary>
    Public Const DBUserPwd = "DBUserPass"
    Public Const DBName = "DBName"

    Public Const CQIntegration = "CQIntegration"
    Public Const CQEnt = "CQIntegrationEnt"
    Public Const CQMain = "CQMain"

    Public Const UpdaterIP = "UpdaterIP"
    Public Const UpdaterDBUserName = "UpdaterDBUserName"
    Public Const UpdaterDBUserPwd = "UpdaterDBUserPass"
    Public Const UpdaterDBName = "UpdaterDBName"
    Public Const UpdaterRememberMe = "UpdaterRememberMe"
    Public Const UpdaterAutoLogin = "UpdaterAutoLogin"
    Public Const UpdaterUserPwd = "UpdaterUserPass"
    Public Const PublicKey = "PublicKey"
    Public Const PasswordIsCipher = "PasswordIsCipher"
    Public Const PolicyWorkPath = "PolicyWorkPath"

    Public Const VELVOVOLiteIP = "VELVOVOLiteIP"
    Public Const VELVOVOLiteDBUserName = "VELVOVOLiteDBUserName"
    Public Const VELVOVOLiteDBUserPwd = "VELVOVOLiteDBUserPass"
    Public Const VELVOVOLiteDBName = "VELVOVOLiteDBName"
    Public Const VELVOVOLite = "VELVOVOLite"

    Public Const RepositorySSHIp = "RepositorySSHIp"
    Public Const RepositorySSHPort = "RepositorySSHPort"
    Public Const RepositorySSHUserName = "RepositorySSHUserName"
    Public Const RepositorySSHPasswords = "RepositorySSHPasswords"
    Public Const RepositorySSHForwardLocalPort = "RepositorySSHForwardLocalPort"
    Public Const RepositorySSHFowardIP = "RepositorySSHFowardIP"
    Public Const RepositorySSHFowardPort = "RepositorySSHFowardPort"

    Public Const RepositoryMysqlIP = "RepositoryMysqlIP"
    ''' <summary>
    ''' The value spells Mysql with a lower-case s while the constant name uses MySql, so a
    ''' case-sensitive match needs the value's spelling.
    ''' </summary>
    Public Const RepositoryMySqlUserName = "RepositoryMysqlUserName"
    Public Const RepositoryMySqlPassWord = "RepositoryMySqlPassWord"
    Public Const RepositoryMysqlDatabaseName = "RepositoryMysqlDatabaseName"

    Public Const ClientUpdatePublicIP = "ClientUpdatePublicIP"
    Public Const ClientUpdatePublicUserName = "ClientUpdatePublicUserName"
    Public Const ClientUpdatePublicPass = "ClientUpdatePublicPass"
    Public Const ClientUpdateDbName = "ClientUpdateDbName"
    Public Const ClientUpdateInstallationFolder = "ClientUpdateInstallationFolder"

    Public Const UpdaterGeneratorIP = "UpdaterGeneratorIP"
    Public Const UpdaterGeneratorDBUserName = "UpdaterGeneratorDBUserName"
    Public Const UpdaterGeneratorDBUserPass = "UpdaterGeneratorDBUserPass"
    Public Const UpdaterGeneratorDBName = "UpdaterGeneratorDBName"
    ''' <summary>
    ''' These two values drop the UpdaterGenerator prefix and are just "CompiledFolder" and
    ''' "UpdatingFolder".
    ''' </summary>
    Public Const UpdaterGeneratorCompiledFolder = "CompiledFolder"
    Public Const UpdaterGeneratorUpdatingFolder = "UpdatingFolder"

    Public Const ScanStoragePath = "ScanStoragePath"

    ''' <summary>
    ''' The Current group repeats the IP, user name, password and database name pattern of the first
    ''' connection group under its own keys.
    ''' </summary>
    Public Const NormalVelvovoIsLocal = "NormalVelvovoIsLocal"
    Public Const CurrentIP = "CurrentIP"
    Public Const CurrentDBUserName = "CurrentDBUserName"
    Public Const CurrentDBUserPwd = "CurrentDBUserPass"
    Public Const CurrentDBName = "CurrentDBName"
    Public Const TraitementTexte = "TraitementTexte"
    Public Const ApplicationCourriel = "ApplicationCourriel"

End Module
