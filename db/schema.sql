-- The login window's database, in PostgreSQL: its tables, and one function for each stored procedure the form calls.
CREATE TABLE SecModule (VID integer PRIMARY KEY, VName text NOT NULL);
CREATE TABLE SecConnection (VID integer PRIMARY KEY, VName text NOT NULL);
CREATE TABLE SecURL (ModuleID integer REFERENCES SecModule, ConnectionID integer REFERENCES SecConnection, URL text NOT NULL,
    PRIMARY KEY (ModuleID, ConnectionID));
CREATE TABLE SecTokenSetup (Version text NOT NULL);
CREATE TABLE SecUser (UserID serial PRIMARY KEY, UserName text UNIQUE NOT NULL, Password text NOT NULL,
    Usersecflage text, Macaddress text, Computername text, Windowloginname text);
CREATE TABLE SecUserLogin (UserID integer REFERENCES SecUser, LoginTime timestamp NOT NULL DEFAULT now());
CREATE TABLE SecUserLoginStatus (UserID integer REFERENCES SecUser, IPAddress text, Macaddress text, Computername text,
    Windowloginname text, Status text, UserMacaddress text, DateTime text);

CREATE FUNCTION spGetSecModule() RETURNS TABLE ("VID" integer, "VName" text) LANGUAGE sql
    AS $$ SELECT VID, VName FROM SecModule ORDER BY VID $$;

CREATE FUNCTION spGetSecConnection() RETURNS TABLE ("VID" integer, "VName" text) LANGUAGE sql
    AS $$ SELECT VID, VName FROM SecConnection ORDER BY VID $$;

CREATE FUNCTION spGetSecURL(module_id integer, connection_id integer) RETURNS TABLE ("URL" text) LANGUAGE sql
    AS $$ SELECT URL FROM SecURL WHERE ModuleID = module_id AND ConnectionID = connection_id $$;

-- The current client version; one empty value while none is recorded.
CREATE FUNCTION spGetSecTokenSetup(client_version text) RETURNS text LANGUAGE sql
    AS $$ SELECT (SELECT Version FROM SecTokenSetup LIMIT 1) $$;

CREATE FUNCTION spGetSecUserByID(user_name text, user_password text)
    RETURNS TABLE ("UserID" integer, "Usersecflage" text, "Macaddress" text, "Computername" text, "Windowloginname" text)
    LANGUAGE sql AS $$ SELECT UserID, Usersecflage, Macaddress, Computername, Windowloginname FROM SecUser
        WHERE UserName = user_name AND Password = user_password $$;

CREATE FUNCTION spSecUserInsertUpdate(mac text, user_name text, user_password text) RETURNS void LANGUAGE sql
    AS $$ UPDATE SecUser SET Macaddress = mac WHERE UserName = user_name AND Password = user_password $$;

CREATE FUNCTION spSecUserLoginInsertUpdate(user_id integer) RETURNS void LANGUAGE sql
    AS $$ INSERT INTO SecUserLogin (UserID) VALUES (user_id) $$;

CREATE FUNCTION spSecUserLoginStatusInsertUpdate(user_id integer, ip_address text, mac_address text, computer_name text,
    windows_user text, status text, user_mac_address text, date_time text) RETURNS void LANGUAGE sql
    AS $$ INSERT INTO SecUserLoginStatus (UserID, IPAddress, Macaddress, Computername, Windowloginname, Status, UserMacaddress, DateTime)
        VALUES (user_id, ip_address, mac_address, computer_name, windows_user, status, user_mac_address, date_time) $$;
