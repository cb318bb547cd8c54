/*
 * Holds process-wide settings in static fields and builds component instances on request.
 * initializeRefObjects derives file paths from an installation folder and sets the internal-mode
 * flag from whether a marker file exists. It then copies the parsed settings file into the static
 * fields, and it must run before getComponentRef, which reads the registry path it sets.
 * getComponentRef reads the XML registry, builds the "pds" and "pdo" components directly and hands
 * any other name to loadDynamicComponentsRef, which loads an assembly by reflection, wires its
 * dependencies recursively and calls its configured initialization methods. webServicesDBCSettings
 * reads the settings file into a DataSet and passes it to one class per section, each of which
 * parses its own table and can write it back through createTable.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Security.Cryptography.X509Certificates;
using System.Web;
using PDL;
using PDL.belmemex.pdl;
using belmemex.util;
using belmemex.util.selection;

/// <summary>
/// All state is static, so every instance and every caller share one set of paths, tokens and
/// flags; re-initializing changes them for the whole process.
/// </summary>
public  class refObjects{

    /// <summary>
    /// These paths stay empty until setInstallPath runs; before then File.Exists on the empty
    /// registry path is false, so getComponentRef returns null.
    /// </summary>
    private static string _regFilePath = ""  ;
    private static string _debugFilePath = "";
    private static string _dbcFilePath = "";

    /// <summary>
    /// Set by setInternalMode from whether the marker file exists in the files folder.
    /// </summary>
    public static bool isInternalMode = false;

    /// <summary>
    /// Filled from the settings file by setSettingsFromDBC, and null when that file has no
    /// connectString table; the pdo component is initialized with this token and is also given
    /// serverConnectionToken_tsd.
    /// </summary>
    public static ConnectionToken serverConnectionToken;
    public static ConnectionToken serverConnectionToken_tsd;
    public static string installationPath;
    
    public static string filesFolderPath;
    public static string errorLogPath;
    /// <summary>
    /// These come from the timeout_interval section; the interval is the duration in seconds,
    /// widened from int to long.
    /// </summary>
    public static bool enableTokenTimeOut;
    public static long allottedTokenIntervals;
    public static bool renewToken;

    /// <summary>
    /// Logging is off and its token is null when the logging section is missing or its server is
    /// blank.
    /// </summary>
    public static bool enableTimeLogging;
    public static ConnectionToken timerLoggingConnectionToken;

    public static string enterpriseID;

    public static byte[] serverAESKey;
    public static int serverAESSize;
    
    /// <summary>
    /// Taken from the local_security section; the certificate is loaded only when the mode is
    /// security_enabled, and the error text collects messages from the load attempt.
    /// </summary>
    public static ConnectionToken.security_mode securityMode;
    public static X509Certificate2 serverx509Cert;
    public static string serverx509CertLoadError;

    

    //--------------------------------------------
    // constructors
    public refObjects(string installPath)
    {
        // The instance constructor only re-runs the static initialization; the new object itself
        // holds no state.
        initializeRefObjects(installPath);       
    }

    /// <summary>
    /// Order matters: setInstallPath must run first because setInternalMode checks _debugFilePath
    /// and setSettingsFromDBC reads _dbcFilePath, both of which it sets. If the settings file
    /// cannot be read, the exception leaves this call after the paths and internal mode have
    /// already been updated.
    /// </summary>
    public static void initializeRefObjects(string installPath)
    {
        setInstallPath(installPath);
        setInternalMode();
        setSettingsFromDBC(_dbcFilePath);      
    }

    // everytime there is a change in the installation path 
    // this method shuld be called. This method will take
    // care of updating all teh relevant ref objects
    private static void setInstallPath(string installPath)
    {
        

        installationPath = installPath;

        // Example: installPath C:\site gives C:\site\bin\files, the folder that holds the
        // registry, the marker file, the settings file and comp_List.xml.
        filesFolderPath = Path.Combine(installationPath, "bin", "files");

        /// SET THESE PATH AND THEIR FILE NAMES

        // Set the RegFilePath
        _regFilePath = Path.Combine(filesFolderPath, "regFile.xml");

        // Set the debug file path
        _debugFilePath = Path.Combine(filesFolderPath, "element79.txt");

        // Set the DBCFilePath
        _dbcFilePath = Path.Combine(filesFolderPath, "mcegold.dbc");
    }

    private static void setInternalMode()
    {
        if (File.Exists(_debugFilePath) == true)  // if debugfile is present then we are in development mode
            isInternalMode = true;              // => developer mode is true
        else
            isInternalMode = false;             // => developer mode is false
    }

    /// <summary>
    /// If the settings file cannot be read, the settings constructor passes the error on, so it
    /// reaches the caller from here.
    /// </summary>
    public static void setSettingsFromDBC(string dbcPath)
    {
        // get the webServicesDBC settings
        webServicesDBCSettings dbcSettings = new webServicesDBCSettings(dbcPath);

        // get the connection token
        serverConnectionToken = dbcSettings.connectToken;
        serverConnectionToken_tsd = dbcSettings.connectToken_tsd;

        // settings for the token timeout
        enableTokenTimeOut = dbcSettings.timeoutSettings.enableTimeout;
        allottedTokenIntervals = dbcSettings.timeoutSettings.timeoutDurationInSeconds;

        // settings for the tokenization
        renewToken = dbcSettings.tokenizationSettings.renewToken;

        // settings for the logging
        enableTimeLogging = dbcSettings.loggingSettings.enableLogging;
        timerLoggingConnectionToken = dbcSettings.loggingSettings.loggingToken;
        

        serverx509Cert = dbcSettings.x509Cert;
        serverx509CertLoadError = dbcSettings.serverx509CertLoadError;
        securityMode = dbcSettings.localsecurityMode;


        // Empty when the settings file has no enterprise table.
        enterpriseID = dbcSettings.enterpriseID;

    }

    /// <summary>
    /// Returns null when the registry file is missing or has no row for the name. The name is
    /// lowercased for both the lookup and the switch, so "PDS" and "pds" reach the same branch.
    /// Unlike loadDynamicComponentsRef, exceptions here are not caught and reach the caller.
    /// </summary>
    public static object getComponentRef(string compName)
    {        
        DataSet dsReg = new DataSet();
        if (File.Exists(_regFilePath))
        {
            dsReg.ReadXml(_regFilePath);
            // The globals basedir is the default root; a component's own basedir column, when
            // present and not DBNull, overrides it.
            string installPath = dsReg.Tables["globals"].Rows[0]["basedir"].ToString();          
            // Single quotes are doubled to escape them inside the DataTable.Select filter; for
            // example o'x becomes ComponentName='o''x'. Only the first matching row is used.
            DataRow[] rows = dsReg.Tables["assembly"].Select("ComponentName='" + compName.ToLower().Replace("'", "''") + "'");
           

            if (rows.Length > 0)
            {
                if (dsReg.Tables["assembly"].Columns.Contains("basedir"))
                {
                    if (DBNull.Value.Equals(rows[0]["basedir"]) == false)
                        installPath = rows[0]["basedir"].ToString();
                }

                // The root and ServiceLocation are joined by plain concatenation, so the separator
                // must come from one of them. For example C:\app\ plus bin\pds.dll gives
                // C:\app\bin\pds.dll, and DirectoryName then yields C:\app\bin, the folder passed
                // to initialization.
                string fullPath = installPath + rows[0]["ServiceLocation"].ToString();
                FileInfo fiFile = new FileInfo(fullPath);                 
                fullPath = fiFile.DirectoryName;
                

                switch (compName.ToLower())
            {
                case "pds":
                    PDS pdsComp = new PDS();
                    // The PDS component is initialized with its own folder and an empty second
                    // argument.
                    pdsComp.initializePds(fullPath, "");
                    return pdsComp;
                    

                case "pdo":
                    PDL.belmemex.pdl.PDL pdoComp = new PDL.belmemex.pdl.PDL();
                    // The pdo component gets the process-wide connection token and its own folder;
                    // the TSD token is attached as a field after initialization.
                    pdoComp.inititializePDO(AppMode.Developer, null, null, 
                                            fullPath, serverConnectionToken, -1, 
                                            false, "", false, true, 0);
                    pdoComp._TSDconnectToken = serverConnectionToken_tsd;
                        
                    return pdoComp;
                    

                default:
                    // Any other name gets a PDL rooted at the PDS component's folder. This PDL is
                    // passed as pdo, so a dependency named "pdo" reuses it instead of being loaded
                    // by reflection. A missing PDS row makes rows[0] throw, and that exception is
                    // not caught here.
                    PDL.belmemex.pdl.PDL defPDL = new PDL.belmemex.pdl.PDL();

                    rows = dsReg.Tables["assembly"].Select("ComponentName='PDS'");
                    string pdsfullPath = installPath + rows[0]["ServiceLocation"].ToString();
                    FileInfo fipdsFile = new FileInfo(pdsfullPath);
                    pdsfullPath = fipdsFile.DirectoryName;

                    defPDL.inititializePDO(AppMode.Developer, null, null, 
                        pdsfullPath, serverConnectionToken, -1, 
                        false, "", false, true, 0);

                    defPDL._TSDconnectToken = serverConnectionToken_tsd;

                    object pdo = defPDL;
                    // Whatever the loader returns, including null on any failure, is returned to
                    // the caller.
                    return loadDynamicComponentsRef(compName, ref pdo);
                   
            }   

            }
        }   // end if (File.Exists(_regFilePath))

            
        return null;
        
    }

    /// <summary>
    /// Builds a component from two sources: the registry row gives the assembly path and class
    /// name, and the comp_List.xml row gives dependencies and initialization methods. Every
    /// failure, including one from a nested dependency load, is written to Trace with the
    /// accumulated debugInfo and turns into a null result. The pdo argument is passed on unchanged
    /// to nested loads, so one PDL instance is shared by the whole dependency tree.
    /// </summary>
    public static object loadDynamicComponentsRef(string compName, ref object pdo)
    {
        object compRef;
        // comp_List.xml sits next to the registry in the files folder; both files are read again
        // on every call, including each nested dependency load.
        string comppath = Path.Combine(filesFolderPath, "comp_List.xml");
        DataSet dCompList = new DataSet();
        DataSet dsReg = new DataSet();
        string debugInfo = "";
        // Separator for every list field read from comp_List.xml.
        char delim = ';';
        try
        {
            dsReg.ReadXml(_regFilePath);
            dCompList.ReadXml(comppath);
            string basedir = dsReg.Tables["globals"].Rows[0]["basedir"].ToString();            
            DataRow[] compRow = dsReg.Tables["assembly"].Select("ComponentName='" + compName.ToLower().Replace("'", "''") + "'");
            // Matches the lowercased name against the name column of comp_List.xml; if the
            // registry has the component but comp_List.xml does not, rows[0] below throws and the
            // method returns null.
            DataRow[] rows = dCompList.Tables["component"].Select("name='" + compName.ToLower().Replace("'", "''") + "'");

            if (compRow.Length > 0)
            {

                // Same root override as in getComponentRef: a non-DBNull per-component basedir
                // replaces the globals value.
                if (dsReg.Tables["assembly"].Columns.Contains("basedir"))
                {
                    if (DBNull.Value.Equals(compRow[0]["basedir"]) == false)
                        basedir = compRow[0]["basedir"].ToString();
                }

                // Plain concatenation again, so the separator must come from basedir or
                // ServiceLocation.
                string srvLocation = basedir + compRow[0]["ServiceLocation"].ToString();
                string className = compRow[0]["ClassName"].ToString();


                FileInfo fiFile = new FileInfo(srvLocation);



                // debugInfo records each step, so the trace written on failure shows how far
                // loading got.
                debugInfo += "ComponentName=" + compName + ";" + Environment.NewLine;
                debugInfo += "compPath=" + srvLocation + ";" + Environment.NewLine;

                // LoadFrom loads the assembly at that path, GetType needs the full type name from
                // ClassName, and CreateInstance needs a public parameterless constructor; a type
                // name that is not found makes CreateInstance fail, which ends in a null result.
                Assembly assm = Assembly.LoadFrom(srvLocation);
                debugInfo += "getting instance ;" + Environment.NewLine;
                Type type = assm.GetType(className);
                compRef = Activator.CreateInstance(type);
                
                // An empty dependencies value skips wiring. Otherwise entry y of dependencies
                // pairs with entry y of dependency_interface, which names a public method that
                // takes the dependency as its single argument.
                if (rows[0]["dependencies"].ToString() != "")
                {
                    string[] depnames = rows[0]["dependencies"].ToString().Split(delim);
                    string[] depInterfaces = rows[0]["dependency_interface"].ToString().Split(delim);
                    debugInfo += "no. of dependencies=" + depnames.Length.ToString() + ";" + Environment.NewLine;

                    for (int y = 0; y < depnames.Length; y++)
                    {
                        object[] initP = new object[1];
                        object objinit;

                        // A dependency named "pdo" reuses the passed PDL when there is one; any
                        // other dependency, or "pdo" when none was passed, is loaded recursively
                        // by name.
                        if (depnames[y].ToLower() == "pdo" && pdo != null)
                        {
                            objinit = pdo;
                        }
                        else
                        {
                            debugInfo += "dependency (" + y.ToString() + ") =" + depnames[y].ToString() + ";" + Environment.NewLine;
                            // The nested call catches its own errors, so a dependency that fails
                            // to load is passed to its method as null instead of stopping this
                            // load.
                            objinit = loadDynamicComponentsRef(depnames[y].ToString(), ref pdo);
                        }

                        initP[0] = objinit;
                        // GetMethod finds a public method by name; if dependency_interface has
                        // fewer entries than dependencies, the index runs past the end and the
                        // whole load returns null.
                        MethodInfo mInfo = compRef.GetType().GetMethod(depInterfaces[y]);
                        mInfo.Invoke(compRef, initP);
                    }
                }

                // Entry j of initializeMethods pairs with entry j of initializeMethods_params.
                // Example: methods "a;b" with params "*appPath*;x" call a with the assembly's
                // folder and b with an empty string.
                if (rows[0]["initializeMethods"].ToString() != "")
                {
                    string[] initMethods = rows[0]["initializeMethods"].ToString().Split(delim);
                    string[] initParams = rows[0]["initializeMethods_params"].ToString().Split(delim);
                    for (int j = 0; j < initMethods.Length; j++)
                    {

                        debugInfo += "init method (" + j.ToString() + ") =" + initMethods[j].ToString() + ";" + Environment.NewLine;
                        MethodInfo miInfo = compRef.GetType().GetMethod(initMethods[j]);
                        object[] param = new object[miInfo.GetParameters().Length];
                        
                        // initializeMethods_params was already split on the same delimiter, so
                        // each entry holds one token and only the first parameter slot is filled;
                        // any further parameters stay null.
                        string[] cInitParams = initParams[j].Split(delim);
                        for (int t = 0; t < cInitParams.Length; t++)
                        {
                            switch (cInitParams[t])
                            {
                                case "*appPath*":
                                    // *appPath* is replaced by the folder of the component's
                                    // assembly file.
                                    param[t] = fiFile.DirectoryName;
                                    break;

                                default:
                                    param[t] = "";
                                    break;
                            }

                        }

                        // Reflection is given null for a method without parameters and the filled
                        // array otherwise.
                        if (param.Length > 0)
                            miInfo.Invoke(compRef, param);
                        else
                            miInfo.Invoke(compRef, null);

                        
                    }

                    
                }
            }
           
            else if (compName.ToLower() == "ui")
            {
                // A name with no registry row gets a plain webUI when it is "ui" in any letter
                // case; any other unknown name yields null.
                compRef = new webUI();
            }
            else
            {
                compRef = null;
            }


        }
        catch (Exception ex)
        {
            // Writes the step trail followed by the full exception text, then returns null.
            System.Diagnostics.Trace.WriteLine(debugInfo + ex.ToString());
            compRef = null;
        }

        return compRef;
    }
//----------------------------------------------------------------------------------------------------
        // this function is kept as a backup
    public static object loadDynamicComponentsRef_new(string compName,ref object pdo)
    {
        object compRef;        

        DataSet dsReg = new DataSet();
        string debugInfo = "";
        char delim = ';';
        try
        {
            dsReg.ReadXml(_regFilePath);
            string basedir = dsReg.Tables["globals"].Rows[0]["basedir"].ToString();
            DataRow[] compRow = dsReg.Tables["assembly"].Select("ComponentName='" + compName.ToLower().Replace("'", "''") + "'");
            if (compRow.Length > 0)
            {

                if (dsReg.Tables["assembly"].Columns.Contains("basedir"))
                {
                    if (DBNull.Value.Equals(compRow[0]["basedir"]) == false)
                        basedir = compRow[0]["basedir"].ToString();
                }

                string srvLocation = basedir + compRow[0]["ServiceLocation"].ToString();
                string className = compRow[0]["ClassName"].ToString();


                FileInfo fiFile = new FileInfo(srvLocation);



                debugInfo += "ComponentName=" + compName + ";" + Environment.NewLine;
                debugInfo += "compPath=" + srvLocation + ";" + Environment.NewLine;

                Assembly assm = Assembly.LoadFrom(srvLocation);
                debugInfo += "getting instance ;" + Environment.NewLine;
                Type type = assm.GetType(className);
                compRef = Activator.CreateInstance(type);
                // Here the dependency lists come from the registry's assembly table, so that table
                // must have the dependencies, dependency_interface, initializeMethods and
                // initializeMethods_params columns.
                if (compRow[0]["dependencies"].ToString() != "")
                {
                    string[] depnames = compRow[0]["dependencies"].ToString().Split(delim);
                    string[] depInterfaces = compRow[0]["dependency_interface"].ToString().Split(delim);
                    debugInfo += "no. of dependencies=" + depnames.Length.ToString() + ";" + Environment.NewLine;

                    for (int y = 0; y < depnames.Length; y++)
                    {
                        object[] initP = new object[1];
                        object objinit;

                        if (depnames[y].ToLower() == "pdo" && pdo != null)
                        {
                            objinit = pdo;
                        }
                        else
                        {
                            debugInfo += "dependency (" + y.ToString() + ") =" + depnames[y].ToString() + ";" + Environment.NewLine;
                            objinit = loadDynamicComponentsRef(depnames[y].ToString(),ref pdo);
                        }
                        initP[0] = objinit;
                        MethodInfo mInfo = compRef.GetType().GetMethod(depInterfaces[y]);
                        mInfo.Invoke(compRef, initP);
                    }
                }

                if (compRow[0]["initializeMethods"].ToString() != "")
                {
                    string[] initMethods = compRow[0]["initializeMethods"].ToString().Split(delim);
                    string[] initParams = compRow[0]["initializeMethods_params"].ToString().Split(delim);
                    for (int j = 0; j < initMethods.Length; j++)
                    {

                        debugInfo += "init method (" + j.ToString() + ") =" + initMethods[j].ToString() + ";" + Environment.NewLine;
                        MethodInfo miInfo = compRef.GetType().GetMethod(initMethods[j]);
                        object[] param = new object[miInfo.GetParameters().Length];

                        string[] cInitParams = initParams[j].Split(delim);
                        for (int t = 0; t < cInitParams.Length; t++)
                        {
                            switch (cInitParams[t])
                            {
                                case "*appPath*":
                                    param[t] = fiFile.DirectoryName;
                                    break;

                                default:
                                    param[t] = "";
                                    break;
                            }

                        }

                        if (param.Length > 0)
                            miInfo.Invoke(compRef, param);
                        else
                            miInfo.Invoke(compRef, null);


                    }


                }
            }
            else if (compName.ToLower() == "ui")
            {
                compRef = new webUI();
            }
            else
            {
                compRef = null;
            }


        }
        catch (Exception ex)
        {
            // Any failure returns null with no trace output.
            compRef = null;
        }

        return compRef;
    }


   
}

/// <summary>
/// Parses the settings file once and exposes each section through read-only properties that forward
/// to the section objects built in the constructor.
/// </summary>
public class webServicesDBCSettings
{
    // private fields
    private databaseConnection _databaseConnection;
    private timeoutInterval _timeoutInterval;
    private tokenization _tokenization;
    private logging _logging;
    private AESSecurity _AESSecurity;
    private localSecurity _localSecurity;
    private enterprise _dbEnterprise;


    // methods for the connection token
    public ConnectionToken connectToken { get { return _databaseConnection.connectToken; } }
    /// <summary>
    /// The section objects always exist after the constructor, but the tokens inside them are null
    /// when the connectString table is missing.
    /// </summary>
    public ConnectionToken connectToken_tsd { get { return _databaseConnection.connectToken_tsd; } }

    // methods for timeout intervals
    public timeoutInterval timeoutSettings { get { return _timeoutInterval; } }

    // methods for the tokenizaiton
    public tokenization tokenizationSettings { get { return _tokenization; } }

    // methods for logging
    public logging loggingSettings { get { return _logging; } }

    // methods for AES Security
    public AESSecurity AESSecuritySettings { get { return _AESSecurity; } }

    // methods for local security
    public ConnectionToken.security_mode localsecurityMode { get { return _localSecurity.securityMode; } }
    /// <summary>
    /// Null unless the local_security section enables security and the certificate load returns
    /// one.
    /// </summary>
    public X509Certificate2 x509Cert { get {return _localSecurity.serverCert; } }

    public string serverx509CertLoadError { get { return _localSecurity.serverx509CertLoadError; } }


    // methods for enterprise
    public string enterpriseID { get { return _dbEnterprise.enterpriseID; } }


    // constructors
    public webServicesDBCSettings(string filePath){

        // Every failure is passed on to the caller. The AES section is
        // never built here, so the AES settings are always null.
        FileInfo fiFile;
        DataSet dsSettings = new DataSet();
        try
        {
            fiFile = new FileInfo(filePath);
            // The file is first read as Unicode-encoded XML; if that reports false, it is decoded
            // through getEncodedXMLFile into a memory stream and read from there.
            if (General.GetUnicodeEncodedXMLFile(filePath, ref dsSettings) == false)
            {
                MemoryStream ms = new MemoryStream();
                General.getEncodedXMLFile(filePath, ref ms);
                dsSettings.ReadXml(ms); 
            }

            // Each section constructor looks for its own table by name and keeps its defaults if
            // the table is absent; a present table with a missing column or a non-numeric value
            // throws, and the catch below passes that on.
            _databaseConnection = new databaseConnection(dsSettings);
            _timeoutInterval = new timeoutInterval(dsSettings);
            _tokenization = new tokenization(dsSettings);
            _logging = new logging(dsSettings);
            _localSecurity = new localSecurity(dsSettings);
            _dbEnterprise = new enterprise(dsSettings);
        }
        catch (Exception ex)
        { 
            // A bare throw rethrows the same exception with its original stack trace.
            throw;
        }
    }

    

    // create DBC file
    public bool createDBCFile(string filePath)
    {
        // Writes each section's table under the name its constructor reads, serializes the DataSet
        // to XML and writes it through WriteUnicodeEncodedXmlFile. The result is that call's
        // return value, or false if any step throws.
        bool blnResult = false;

        DataSet dsSettings = new DataSet("UIPaths");

        try
        {
            // connection string
            dsSettings.Tables.Add(_databaseConnection.createTable());

            // timeoutInterval
            dsSettings.Tables.Add(_timeoutInterval.createTable());

            // tokenization
            dsSettings.Tables.Add(_tokenization.createTable());

            // logging
            dsSettings.Tables.Add(_logging.createTable());

            // Local Security
            dsSettings.Tables.Add(_localSecurity.createTable());

            // Enterprise
            dsSettings.Tables.Add(_dbEnterprise.createTable());

            
            

            // AcceptChanges marks the rows as unchanged before GetXml serializes the current
            // values.
            dsSettings.AcceptChanges();
            string strXml = dsSettings.GetXml();

            blnResult = General.WriteUnicodeEncodedXmlFile(ref strXml, filePath);
        }
        catch (Exception ex)
        { 
            // nothing to do...
            blnResult = false;
        }

        return blnResult;
    }

}




// *************************************

public class databaseConnection{
    /// <summary>
    /// The TSD token has its own table, but that table is read only when the main connectString
    /// table exists.
    /// </summary>
    private string _tableName = "connectString";
    private ConnectionToken _connectToken;

    private string _tableName_tsd = "tsd_connect_string";
    private ConnectionToken _connectToken_tsd;    
    
    public ConnectionToken connectToken
    {
        get { return _connectToken; }
        set { _connectToken = value; }
    }

    public ConnectionToken connectToken_tsd
    {
        get { return _connectToken_tsd; }
        set { _connectToken_tsd = value; }   
    }

    /// <summary>
    /// When connectString is missing, both tokens stay null. The TSD token reuses the connection
    /// type and port mode parsed from the main table and takes only the credentials, server,
    /// database and port from tsd_connect_string, so that table must exist whenever connectString
    /// does.
    /// </summary>
    public databaseConnection(DataSet settingsDS)
    {      

        if (settingsDS.Tables.Contains(_tableName))
        {
            bool blnUseDynamicPort = true;

            // isSQL is parsed by name or by number into the connection type; createTable writes
            // the numeric value, which Enum.Parse also accepts.
            ConnectionToken.connectionType conType = (ConnectionToken.connectionType)Enum.Parse(typeof(ConnectionToken.connectionType), settingsDS.Tables[_tableName].Rows[0]["isSQL"].ToString());
            // Only the exact text "1" selects a fixed port; any other value, including an empty
            // one, keeps the dynamic port.
            if (settingsDS.Tables[_tableName].Rows[0]["usePort"].ToString() == "1")
                blnUseDynamicPort = false;
            connectToken = new ConnectionToken(conType,
                                               settingsDS.Tables[_tableName].Rows[0]["userid"].ToString(),
                                               settingsDS.Tables[_tableName].Rows[0]["password"].ToString(),
                                               settingsDS.Tables[_tableName].Rows[0]["server"].ToString(),
                                               settingsDS.Tables[_tableName].Rows[0]["database"].ToString(),
                                               blnUseDynamicPort,
                                               settingsDS.Tables[_tableName].Rows[0]["port"].ToString());

            connectToken_tsd = new ConnectionToken(conType,
                                                settingsDS.Tables[_tableName_tsd].Rows[0]["userid"].ToString(),
                                               settingsDS.Tables[_tableName_tsd].Rows[0]["password"].ToString(),
                                               settingsDS.Tables[_tableName_tsd].Rows[0]["server"].ToString(),
                                               settingsDS.Tables[_tableName_tsd].Rows[0]["database"].ToString(),
                                               blnUseDynamicPort,
                                               settingsDS.Tables[_tableName_tsd].Rows[0]["port"].ToString());
        }

    }

    // create the datatable
    public DataTable createTable()
    {
        // Writes one row from the main token only. Alias and databasetype are written but never
        // read by the constructor, and with no main token, reading connectMode throws, so
        // createDBCFile returns false.
        DataTable dtDBSettings = new DataTable(_tableName);
        DataRow drTemp;
        int intType=0;

        dtDBSettings.Columns.Add("alias");
        dtDBSettings.Columns.Add("databasetype");
        dtDBSettings.Columns.Add("server");
        dtDBSettings.Columns.Add("database");
        dtDBSettings.Columns.Add("userid");
        dtDBSettings.Columns.Add("password");
        dtDBSettings.Columns.Add("isSQL");
        dtDBSettings.Columns.Add("usePort");
        dtDBSettings.Columns.Add("port");
        dtDBSettings.AcceptChanges();

        drTemp = dtDBSettings.NewRow();

        intType = (int)connectToken.connectMode;        

        drTemp["alias"] = connectToken.Database;
        drTemp["databasetype"] = "SQL";
        drTemp["server"] = connectToken.Server;
        drTemp["database"] = connectToken.Database;
        drTemp["userid"] = connectToken.Login;
        drTemp["password"] = connectToken.Password;
        drTemp["isSQL"] = intType;
        // Reading treats "1" as a fixed port, so a fixed port is stored as "1" and a dynamic port
        // as "0".
        drTemp["usePort"] = connectToken.useDynamicPort ? 0 : 1;
        drTemp["port"] = connectToken.portNumber;
        dtDBSettings.Rows.Add(drTemp);
        dtDBSettings.AcceptChanges();

        return dtDBSettings;
    }

}

/// <summary>
/// Enable is stored as an int. A read maps 0 to false and anything else to true, and the setter
/// stores true as 1.
/// </summary>
public class timeoutInterval
{
    private string _tableName = "timeout_interval";

    private int _enableTimeout = 0;
    public bool enableTimeout
    {
        get
        {
            if(_enableTimeout == 0)
                return false;
            else 
                return true;
        }
        set
        {
            if(value == true)
                _enableTimeout = 1;
            else
                _enableTimeout = 0;
        }
    }

    private int _timeoutDurationInSeconds = 0;
    /// <summary>
    /// The setter ignores negative values and keeps the old one; for example, setting -5 after 30
    /// leaves 30.
    /// </summary>
    public int timeoutDurationInSeconds { 
        get { return _timeoutDurationInSeconds; } 
        set { 
            if(value>=0)
                _timeoutDurationInSeconds = value ;
        } 
    }

    public timeoutInterval(DataSet settingsDS){

        if (settingsDS.Tables.Contains(_tableName))
        {
            // Both values are parsed with int.Parse straight into the fields, so the setter's
            // non-negative check does not apply and any integer is kept; a non-integer value
            // throws.
            _enableTimeout = int.Parse(settingsDS.Tables[_tableName].Rows[0]["enable"].ToString());
            _timeoutDurationInSeconds = int.Parse(settingsDS.Tables[_tableName].Rows[0]["seconds"].ToString());
        }
    }

    // create the table
    public DataTable createTable()
    {
        DataTable dtTable = new DataTable(_tableName);
        dtTable.Columns.Add("enable");
        dtTable.Columns.Add("seconds");
        dtTable.AcceptChanges();

        DataRow drTemp = dtTable.NewRow();

        // The raw int fields are written, so an enable value read as 7 is written back as 7, not
        // 1.
        drTemp["enable"] = _enableTimeout;
        drTemp["seconds"] = _timeoutDurationInSeconds;

        dtTable.Rows.Add(drTemp);
        dtTable.AcceptChanges();

        return dtTable;
    }
}

/// <summary>
/// Stored the same way as the timeout enable: 0 is false and 1 is true.
/// </summary>
public class tokenization {
    private string _tableName = "tokenization";
    private int _renewToken = 0;
    public bool renewToken { 
        get{
            if (_renewToken == 0)
                return false;
            else
                return true;
        }
        set{
            if (value == true)
                _renewToken = 1;
            else
                _renewToken = 0;
        }
    }

    public tokenization(DataSet settingsDS){
        if (settingsDS.Tables.Contains(_tableName))
        {
            // A missing renew_token column or non-integer text throws, and the settings
            // constructor passes that to its caller.
            _renewToken = int.Parse(settingsDS.Tables[_tableName].Rows[0]["renew_token"].ToString());
        }
    }
    
    // create the table
    public DataTable createTable()
    {
        // One column and one row holding the stored int as it was read.
        DataTable dtTable = new DataTable(_tableName);
        dtTable.Columns.Add("renew_token");

        DataRow drTemp = dtTable.NewRow();

        drTemp["renew_token"] = _renewToken;

        dtTable.Rows.Add(drTemp);
        dtTable.AcceptChanges();

        return dtTable;
    }



}

/// <summary>
/// A missing or blank server disables logging and leaves the token null. createTable then writes
/// only the enable flag for this section.
/// </summary>
public class logging {
    private string _tableName = "logging";

    private int _enable = 0;
    public bool enableLogging
    {
        get
        {
            if (_enable == 0)
                return false;
            else
                return true;
        }
        set
        {
            if (value == true)
                _enable = 1;
            else
                _enable = 0;
        }
    }

    private ConnectionToken _loggingToken=null;
    public ConnectionToken loggingToken { get { return _loggingToken; } set { _loggingToken = value; } }

    public logging(DataSet settingsDS){
        if (settingsDS.Tables.Contains(_tableName))
        {
            bool blnUseDynamicPort = true;

            // enable is parsed before the server check, so a non-integer enable value throws even
            // when the server is blank.
            _enable = int.Parse(settingsDS.Tables[_tableName].Rows[0]["enable"].ToString());

            if (String.IsNullOrWhiteSpace(settingsDS.Tables[_tableName].Rows[0]["server"].ToString()))
            {
                _enable = 0;
            }
            else
            {
                // The type and port-mode parsing match databaseConnection: isSQL by name or
                // number, and only "1" selects a fixed port.
                ConnectionToken.connectionType conType = (ConnectionToken.connectionType)Enum.Parse(typeof(ConnectionToken.connectionType), settingsDS.Tables[_tableName].Rows[0]["isSQL"].ToString());
                if (settingsDS.Tables[_tableName].Rows[0]["usePort"].ToString() == "1")
                    blnUseDynamicPort = false;
                _loggingToken = new ConnectionToken(conType,
                                                    settingsDS.Tables[_tableName].Rows[0]["userid"].ToString(),
                                                    settingsDS.Tables[_tableName].Rows[0]["password"].ToString(),
                                                    settingsDS.Tables[_tableName].Rows[0]["server"].ToString(),
                                                    settingsDS.Tables[_tableName].Rows[0]["database"].ToString(),
                                                    blnUseDynamicPort,
                                                    settingsDS.Tables[_tableName].Rows[0]["port"].ToString());
            }
        }
    }

    // create the table
    public DataTable createTable()
    {
        DataTable dtDBSettings = new DataTable(_tableName);
        DataRow drTemp;
        int intType = 0;

        dtDBSettings.Columns.Add("enable");
        dtDBSettings.Columns.Add("alias");
        dtDBSettings.Columns.Add("databasetype");
        dtDBSettings.Columns.Add("server");
        dtDBSettings.Columns.Add("database");
        dtDBSettings.Columns.Add("userid");
        dtDBSettings.Columns.Add("password");
        dtDBSettings.Columns.Add("isSQL");
        dtDBSettings.Columns.Add("usePort");
        dtDBSettings.Columns.Add("port");
        dtDBSettings.AcceptChanges();

        drTemp = dtDBSettings.NewRow();
        
        if (loggingToken == null)
        {
            drTemp["enable"] = _enable;
            drTemp["server"] = "";
            dtDBSettings.Rows.Add(drTemp);
            dtDBSettings.AcceptChanges();
            return dtDBSettings;
        }

        intType = (int)loggingToken.connectMode;

        drTemp["enable"] = _enable;
        drTemp["alias"] = loggingToken.Database;
        drTemp["databasetype"] = "SQL";
        drTemp["server"] = loggingToken.Server;
        drTemp["database"] = loggingToken.Database;
        drTemp["userid"] = loggingToken.Login;
        drTemp["password"] = loggingToken.Password;
        drTemp["isSQL"] = intType;
        drTemp["usePort"] = loggingToken.useDynamicPort ? 0 : 1;
        drTemp["port"] = loggingToken.portNumber;
        dtDBSettings.Rows.Add(drTemp);
        dtDBSettings.AcceptChanges();

        return dtDBSettings;
    }

}

public class AESSecurity{
    private string _tableName = "aes_security";
    private int _generateAESOnStartUp = 0;
    public bool generateAESOnStartUp
    {
        get
        {
            if (_generateAESOnStartUp == 0)
                return false;
            else
                return true;
        }
        set
        {
            if (value == true)
                _generateAESOnStartUp = 1;
            else
                _generateAESOnStartUp = 0;
        }
    }

    private int _AESKeySize = 0;
    public int AESKeySize
    {
        get
        {
            return _AESKeySize;
        }
        set
        {
            // Only 0 and 1 are accepted; any other value leaves the previous one.
            if(value >= 0 && value <2)
                _AESKeySize = value;
        }
    }

    public AESSecurity(DataSet settingsDS){
        if (settingsDS.Tables.Contains(_tableName))
        {
            _generateAESOnStartUp = int.Parse(settingsDS.Tables[_tableName].Rows[0]["generate_aes_on_startup"].ToString());
            // Unlike the enable flag, the key size goes through the setter, so a stored 2 leaves
            // it at 0.
            AESKeySize = int.Parse(settingsDS.Tables[_tableName].Rows[0]["aes_key_size"].ToString());
        }

    }

    // createTable
    public DataTable createTable()
    {
        DataTable dtTable = new DataTable(_tableName);
        dtTable.Columns.Add("generate_aes_on_startup");
        dtTable.Columns.Add("aes_key_size");
        dtTable.AcceptChanges();

        DataRow drTemp = dtTable.NewRow();

        drTemp["generate_aes_on_startup"] = _generateAESOnStartUp;
        drTemp["aes_key_size"] = AESKeySize;
        
        dtTable.Rows.Add(drTemp);
        dtTable.AcceptChanges();

        return dtTable;
    }
}

/// <summary>
/// Holds the id from the enterprise table, or an empty string when that table is absent; the id is
/// read-only after construction.
/// </summary>
public class enterprise{
    private string _tableName = "enterprise";
    private string _enterpriseID = "";

    public string enterpriseID { get { return _enterpriseID; } }

    public enterprise(DataSet settingsDS){
        if (settingsDS.Tables.Contains(_tableName))
            _enterpriseID = settingsDS.Tables[_tableName].Rows[0]["id"].ToString();
    }

    // create Datatable
    public DataTable createTable()
    {
        DataTable dtTable = new DataTable(_tableName);
        dtTable.Columns.Add("id");
        dtTable.AcceptChanges();

        DataRow drTemp = dtTable.NewRow();
        drTemp["id"] = _enterpriseID;
        dtTable.Rows.Add(drTemp);
        dtTable.AcceptChanges();

        return dtTable;
    }
}


/// <summary>
/// Reads the security mode and, when security is enabled, loads the server certificate either from
/// a certificate store or from a file; createTable writes the stored settings back.
/// </summary>
public class localSecurity{
    private string _serverx509CertLoadError=""; 
    private X509Certificate2 _serverCert = null;
    private string _tableName = "local_security";

    /// <summary>
    /// Zero cast to the enum is the mode used when the local_security table is missing.
    /// </summary>
    private ConnectionToken.security_mode _securityMode=0;
    private int _locationType=0;
    private string _certSubject = "";
    private int _storeNameIndex=0;
    private int _storeLocationIndex=0;
    private string _certLocation = "";
    private string _certPassword = "";


    public ConnectionToken.security_mode securityMode { get { return _securityMode; } }
    public X509Certificate2 serverCert { get { return _serverCert;}}
    public string serverx509CertLoadError { get { return _serverx509CertLoadError; } }

    public localSecurity(DataSet settingsDS){
        if (settingsDS.Tables.Contains(_tableName))
        {
            _securityMode = (ConnectionToken.security_mode)Enum.Parse(typeof(ConnectionToken.security_mode), settingsDS.Tables[_tableName].Rows[0]["security_type"].ToString());            

            // Any mode other than security_enabled leaves the location, store and file fields at
            // their defaults and the certificate null.
            if (_securityMode == ConnectionToken.security_mode.security_enabled)
            {
                _locationType = int.Parse(settingsDS.Tables[_tableName].Rows[0]["location_type"].ToString());
                if (_locationType == 0) // means we're searching the certificate store
                {
                    // Store name and location are stored as integer indexes and passed as is to
                    // the lookup.
                    _storeNameIndex = int.Parse(settingsDS.Tables[_tableName].Rows[0]["store_name"].ToString());
                    _storeLocationIndex = int.Parse(settingsDS.Tables[_tableName].Rows[0]["store_location"].ToString());

                    _serverx509CertLoadError = "Searching for " + _certSubject + Environment.NewLine;
                    

                    // The error string is passed by ref, so the lookup can write to the text
                    // started above.
                    _serverCert = x509Encryption.GetX509Certificate(_certSubject, _storeNameIndex, _storeLocationIndex,ref _serverx509CertLoadError);
                    
                    
                }
                else
                {
                    // Any location_type other than 0 reads a certificate file path and its
                    // password.
                    _certLocation = settingsDS.Tables[_tableName].Rows[0]["certificate_location"].ToString();
                    _certPassword = settingsDS.Tables[_tableName].Rows[0]["certificate_password"].ToString();
                    

                    _serverCert = x509Encryption.GetX509CertificateFromFilePath(_certLocation, _certPassword, ref _serverx509CertLoadError);
                    
                }
                  
            }
        }
  

    }

    // create Datatable
    public DataTable createTable()
    {
        DataTable dtTable = new DataTable(_tableName);
        dtTable.Columns.Add("security_type");
        dtTable.Columns.Add("location_type");
        dtTable.Columns.Add("store_name");
        dtTable.Columns.Add("store_location");
        dtTable.Columns.Add("certificate_location");
        dtTable.Columns.Add("certificate_password");
        dtTable.AcceptChanges();

        DataRow drTemp = dtTable.NewRow();
        // The mode is written as its number, which Enum.Parse accepts on the next read; the
        // password is written back as the stored text.
        drTemp["security_type"] = (int)_securityMode;
        drTemp["location_type"] = _locationType;
        drTemp["store_name"] = _storeNameIndex;
        drTemp["store_location"] = _storeLocationIndex;
        drTemp["certificate_location"] = _certLocation;
        drTemp["certificate_password"] = _certPassword;


        dtTable.Rows.Add(drTemp);
        dtTable.AcceptChanges();

        return dtTable;
    }   
}
