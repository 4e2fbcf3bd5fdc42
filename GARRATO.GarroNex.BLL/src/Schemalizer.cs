/*
 * Upgrades a database from the schema number stored in AGLOBALEX.ADBSCHEMA to 136, or leaves a
 * higher number as it is, in two phases. First, under one serializable transaction, it reads that
 * number and walks an ascending ladder of guarded steps for the current database type, each
 * issuing SQL and advancing iNewSchema. It then writes the final number and commits, rolling
 * everything back on any exception. Second, after the connection closes, it tests the starting
 * number iStart against thresholds to seed values, add localized text for every locale and convert
 * data through business objects.
 */
using System;
using System.Data;
using CSLA.Data;
using GARRATO.Data;

namespace GARRATO.GarroNex.BLL
{

    public partial class DBManager
	{
		#region Schemalizer

		public partial class Schemalizer
		{

			#region DataPortal_Update

			/// <summary>
			/// This is called by the AyaBiz Maintenance Class to allow for any
			/// schema changes needed 
			/// </summary>
			/// <exception cref="ApplicationException">An error occurred while updating the schema</exception>
			[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1814:PreferJaggedArraysOverMultidimensional", MessageId = "Member", Justification = "Convenience")]
			public void DataPortal_Update()
			{
				// Set before the connection pool is touched and cleared only as the very last
				// statement of the method. The flag therefore covers both the transactional ladder
				// and every object-level pass that follows it, including the contact, contract,
				// region and unit conversions that save business objects.
				AyaBizUtils._SchemaUpdating = true;

				// Called on the database object before GetConnection, so whatever it does to
				// pooled connections is done before the connection used for this update is taken.
				DBUtil.DB.ClearPool();
				// Declared here but assigned only after the switch, where it carries the single
				// parameterized UPDATE that stores the final schema number under the same
				// transaction as the reads.
				DBCommandWrapper cmd;

				//track upgrade start schema so that stuff that must be done for all upgrades
				//doesn't get double run after an update.
				int iStart = int.MaxValue;

				// _cn and _tr are fields rather than locals, so they stay reachable by other
				// members of the class while this block runs. The using statement disposes the
				// connection when the block ends, after the finally below has already closed it.
				using (_cn = DBUtil.DB.GetConnection())
				{
					_cn.Open();
					// Serializable is the strictest ADO.NET isolation level: rows and key ranges
					// read through _tr stay locked against other writers until Commit or Rollback.
					// The schema number read next therefore cannot be changed by another
					// transaction before this one writes its own value.
					_tr = _cn.BeginTransaction(IsolationLevel.Serializable);
					try
					{

						//check schema value
						object iCur = DBUtil.GetScalarFromSQLString("SELECT AGLOBALEX.ADBSCHEMA FROM AGLOBALEX", _tr);
						// Covers both an empty AGLOBALEX, where no value comes back, and a NULL
						// stored in ADBSCHEMA; comparing with DBNull.Value works by reference
						// because it is a singleton. The throw sits inside the try, so the catch
						// below rolls back and wraps it: the caller sees the FATAL ERROR banner
						// followed by this message, with this exception as InnerException.
						if (iCur == null || iCur == DBNull.Value)
						{
							throw new ApplicationException("\r\nDBManager-SchemaUpdate: Unable to determine current DB schema version\r\n");
						}

						// An unboxing cast: it succeeds only when the provider hands back a boxed
						// Int32. A boxed short, long or decimal raises InvalidCastException here,
						// which the catch wraps and rethrows like any other failure.
						int iNewSchema = (int)iCur;

						//set iStart BEFORE using it since it might be set inside these next if statements
						iStart = iNewSchema;
						// Each supported database type has its own complete ladder with
						// dialect-specific SQL, and both ladders currently end by setting 136. Any
						// other type reaches the default case, whose exception is rolled back and
						// wrapped like the rest.
						switch (DBUtil.DB.DBType)
						{
							case DataBaseType.FireBird:
								{

									// Every step has the same shape: it runs only while iNewSchema
									// is below its threshold and ends by setting iNewSchema to
									// that threshold. Because the number only grows, steps run in
									// ascending order and each at most once per call. A database
									// at 3 runs every step from here down; one at 70 skips
									// straight to the < 71 step; one already at 136 runs none and
									// writes 136 back unchanged.
									if (iNewSchema < 4)
									{
										// D_GUID, D_BOOL and D_MEMO are not built-in Firebird
										// types but domains, so these statements depend on those
										// domains already existing in the target database. Text
										// meant for people uses the UNICODE_FSS character set with
										// its matching collation, while identifier-like text such
										// as ASYNCCHECKPOINT uses ASCII.
										DDL(@"CREATE TABLE AINTEGRATION (
	AID D_GUID NOT NULL,
	ACREATED TIMESTAMP,
	AMODIFIED TIMESTAMP,
	ACREATOR D_GUID,
	AMODIFIER D_GUID,
	AACTIVE D_BOOL NOT NULL,
	ANAME VARCHAR(255) CHARACTER SET UNICODE_FSS NOT NULL COLLATE UNICODE_FSS,
	ALASTCONNECT TIMESTAMP,
	AIOBJECT BLOB SEGMENT SIZE 1,
	AIOBJECTSIZE INTEGER,
	AAPPID D_GUID NOT NULL,
	AAPPVERSION VARCHAR(25) CHARACTER SET UNICODE_FSS NOT NULL COLLATE UNICODE_FSS,
	ASYNCCHECKPOINT VARCHAR(255) CHARACTER SET ASCII COLLATE ASCII
); ");

										// The primary key is added as its own statement after the
										// table exists, which gives the constraint the explicit
										// name PK_INTEGR.
										DDL("ALTER TABLE AINTEGRATION ADD CONSTRAINT PK_INTEGR PRIMARY KEY (AID); ");
										// Being UNIQUE on AAPPID, this index lets the table hold
										// at most one integration row per application ID; a second
										// insert with the same AAPPID fails.
										DDL("CREATE UNIQUE INDEX IDX_AINTEGRATION1 ON AINTEGRATION(AAPPID); ");

										// Each map row ties one object, identified by ID and type,
										// to an ID held by the other side of an integration, with
										// a checksum for each side and a last sync time that must
										// be set.
										DDL(@"CREATE TABLE AINTEGRATIONMAP (
	AID D_GUID NOT NULL,
	ACREATED TIMESTAMP NOT NULL,
	AMODIFIED TIMESTAMP NOT NULL,
	ACREATOR D_GUID NOT NULL,
	AMODIFIER D_GUID NOT NULL,
	AINTEGRATIONID D_GUID NOT NULL,
	AROOTOBJECTID D_GUID NOT NULL,
	AROOTOBJECTTYPE SMALLINT NOT NULL,
	AFOREIGNID VARCHAR(255) CHARACTER SET ASCII NOT NULL COLLATE ASCII,
	ANAME VARCHAR(255) CHARACTER SET UNICODE_FSS COLLATE UNICODE_FSS,
	AFOREIGNCHECKSUM VARCHAR(255) CHARACTER SET ASCII COLLATE ASCII,
	AGARRONEXCHECKSUM VARCHAR(255) CHARACTER SET ASCII COLLATE ASCII,
	AMAPOBJECT BLOB SEGMENT SIZE 1,
	AMAPOBJECTSIZE INTEGER,
	ALASTSYNC TIMESTAMP NOT NULL
); ");


										// The map table then gets its key, a foreign key into
										// AINTEGRATION, a plain index for lookups by integration
										// and a unique index; each statement needs the table
										// created just above it.
										DDL("ALTER TABLE AINTEGRATIONMAP ADD CONSTRAINT PK_INTMAP PRIMARY KEY (AID);");
										DDL("ALTER TABLE AINTEGRATIONMAP ADD CONSTRAINT FK_AINTEGRATIONMAP1 FOREIGN KEY (AINTEGRATIONID) REFERENCES AINTEGRATION(AID);");
										DDL("CREATE INDEX IDX_AINTEGRATIONMAP1 ON AINTEGRATIONMAP(AINTEGRATIONID);");
										// Unique on AROOTOBJECTID and AROOTOBJECTTYPE only, so one
										// object can be mapped just once across all integrations.
										// The < 29 step, and again the < 135 step, drop and
										// rebuild this index with AINTEGRATIONID added, which then
										// allows one map row per object per integration.
										DDL("CREATE UNIQUE INDEX IDX_AINTEGRATIONMAP2 ON AINTEGRATIONMAP(AROOTOBJECTID,AROOTOBJECTTYPE);");

										// The log table has no primary key; rows are reached
										// through the two indexes on integration ID and creation
										// time that are created right after it.
										DDL(@"CREATE TABLE AINTEGRATIONLOG (
	ACREATED TIMESTAMP NOT NULL,
	ACREATOR D_GUID NOT NULL,
	AINTEGRATIONID D_GUID NOT NULL,
	AMESSAGE VARCHAR(500) CHARACTER SET UNICODE_FSS NOT NULL COLLATE UNICODE_FSS
); ");

										DDL("CREATE INDEX IDX_AINTEGRATIONLOG1 ON AINTEGRATIONLOG(AINTEGRATIONID);");
										DDL("CREATE INDEX IDX_AINTEGRATIONLOG2 ON AINTEGRATIONLOG(ACREATED);");

										iNewSchema = 4;
									}



									// Only rows whose locale is exactly English and whose key
									// matches are changed; every other locale keeps its existing
									// text for these two keys, and a missing key updates zero rows
									// without error.
									if (iNewSchema < 5)
									{
										//change language values per ticket #2230
										DDL("UPDATE aLocalizedText SET aDisplayText= 'FALSE restricts access to part entry and selection of parts used within service workorders. TRUE allows access to all inventory functions.' WHERE aLocalizedText.aLocale='English' AND aLocalizedText.aKey='Global.Label.UseInventory.Description'");
										DDL("UPDATE aLocalizedText SET aDisplayText= 'GarroNex transportable Locale file (*.xml)' WHERE aLocalizedText.aLocale='English' AND aLocalizedText.aKey='Locale.Label.LocaleFile'");

										iNewSchema = 5;
									}



									// The table gets no primary key; rows are tied to users only
									// through the foreign key into AUSER, which requires every
									// AUSERID to match an existing user row.
									if (iNewSchema < 6)
									{
										//track last viewed list settings
										DDL(@"CREATE TABLE aUIUserGridLastView ( 
AUSERID D_GUID NOT NULL, 
AGRIDKEY VARCHAR(255) CHARACTER SET ASCII NOT NULL COLLATE ASCII, 
AVIEWXML D_MEMO, 
AFILTERID D_GUID); ");

										DDL("ALTER TABLE aUIUserGridLastView ADD CONSTRAINT FK_aUIUserGridLastView1 FOREIGN KEY (AUSERID) REFERENCES AUSER(AID);");
										DDL("CREATE INDEX IDX_aUIUserGridLastView1 ON aUIUserGridLastView(AUSERID);");

										iNewSchema = 6;
									}


									// Both owner columns are nullable and each gets a foreign key
									// below, so a filter row may point at one user, one security
									// group, both or neither, while any non-null value must match
									// an existing row.
									if (iNewSchema < 7)
									{
										//Add grid filter option to application
										DDL(@"CREATE TABLE aGridFilter ( 
aID D_GUID NOT NULL, 
ACREATED TIMESTAMP, 
AMODIFIED TIMESTAMP, 
ACREATOR D_GUID, 
AMODIFIER D_GUID, 
AGRIDKEY VARCHAR(255) CHARACTER SET ASCII NOT NULL COLLATE ASCII, 
ANAME VARCHAR(255) CHARACTER SET UNICODE_FSS NOT NULL COLLATE UNICODE_FSS, 
AFILTERXML D_MEMO, 
aOnlyUserID D_GUID, 
aOnlySecurityGroupID D_GUID
 ); ");
										DDL("ALTER TABLE aGridFilter ADD CONSTRAINT FK_aGridFilter1 FOREIGN KEY (aOnlyUserID) REFERENCES AUSER(AID);");
										DDL("ALTER TABLE aGridFilter ADD CONSTRAINT FK_aGridFilter2 FOREIGN KEY (aOnlySecurityGroupID) REFERENCES ASECURITYGROUP(AID);");

										// Grants the new Object.GridFilter right at
										// ReadWriteDelete through
										// AddNewUserRightToAllSecurityGroups, after the table
										// exists; the SQL Server ladder makes the same call at the
										// same threshold.
										AddNewUserRightToAllSecurityGroups("Object.GridFilter", SecurityLevelTypes.ReadWriteDelete);

										iNewSchema = 7;
									}


									// Steps with no work still set their number, so the stored
									// value climbs one threshold at a time; a database whose
									// stored number is 8 or 9 resumes at the < 10 step without
									// rerunning anything earlier.
									if (iNewSchema < 8)
									{
										//Nothing
										iNewSchema = 8;
									}

									if (iNewSchema < 9)
									{
										//Nothing
										iNewSchema = 9;
									}

									if (iNewSchema < 10)
									{
										// Only English rows with exactly these keys are changed; a
										// key that is absent simply updates zero rows, so the step
										// never fails on a database lacking any of these four
										// labels.
										DDLNoUpper("UPDATE ALOCALIZEDTEXT SET aDisplayText='Model name, serial number' WHERE ALOCALE='English' AND AKEY='UnitNameDisplayFormats.Label.ModelSerial'");
										DDLNoUpper("UPDATE ALOCALIZEDTEXT SET aDisplayText='Serial number, model name' WHERE ALOCALE='English' AND AKEY='UnitNameDisplayFormats.Label.SerialModel'");
										DDLNoUpper("UPDATE ALOCALIZEDTEXT SET aDisplayText='Serial number, model name, vendor' WHERE ALOCALE='English' AND AKEY='UnitNameDisplayFormats.Label.SerialModelVendor'");
										DDLNoUpper("UPDATE ALOCALIZEDTEXT SET aDisplayText='Vendor, model name, serial number' WHERE ALOCALE='English' AND AKEY='UnitNameDisplayFormats.Label.VendorModelSerial'");
										iNewSchema = 10;
									}

									// Copies each part's current cost into every work order item
									// part row through a correlated subquery. A row whose APARTID
									// matches no APART row gets NULL, since a scalar subquery with
									// no rows yields NULL; a part costing 12.50 sets 12.50 on all
									// of its item rows, whatever they held before.
									if (iNewSchema < 11)
									{
										//populate the cost with current part cost
										DDL(@"UPDATE aworkorderitempart set acost=(select acost from apart where apart.aid=aworkorderitempart.apartid)");
										iNewSchema = 11;
									}

									// Firebird gets a two-pass form of the serial update: the
									// matching IDs are first read into a list, then each one is
									// updated with its own parameterized command. The SQL Server
									// ladder does the same with a single UPDATE ... FROM join.
									if (iNewSchema < 12)
									{
										//Fix for error where unaccounted for scenario was possible when receiving to inventory
										//Unsure of GarroNex's behavior if a serialized item didn't have one but was showing in "serials in inventory"
										//and they did an inventory adjustment or part usage, this query refires aAvailable off for such serials
										//that meet that criteria
										SafeDataReader dr = null;
										// Holds the IDs as boxed Guid values; they are unboxed
										// with a cast when each update command is built.
										System.Collections.ArrayList al = new System.Collections.ArrayList();
										try
										{

											// Selects serials still marked available whose
											// inventory adjustment item has a negative quantity,
											// joining on APARTSERIAL.AADJUSTMENTID. Serials with
											// no adjustment row are not returned, because this is
											// an inner join.
											dr = DBUtil.GetReaderFromSQLString(@"SELECT APARTSERIAL.AID FROM APARTSERIAL INNER JOIN APARTINVENTORYADJUSTMENTITEM ON (APARTINVENTORYADJUSTMENTITEM.AID = APARTSERIAL.AADJUSTMENTID) WHERE APARTINVENTORYADJUSTMENTITEM.AQUANTITYADJUSTMENT<0 AND APARTSERIAL.AAVAILABLE=1 ", _tr);

											while (dr.Read())
											{
												al.Add(dr.GetGuid("aID"));
											}
											// The reader is closed before the first UPDATE is
											// issued, so no update runs on the transaction while
											// its result set is still open.
											dr.Close();

											foreach (object o in al)
											{
												// A new command is built for every ID; both values
												// travel as parameters, with @FALSE sent as a
												// Boolean rather than written into the SQL as a
												// literal.
												DBCommandWrapper c = DBUtil.GetCommandFromSQL("UPDATE APARTSERIAL SET APARTSERIAL.AAVAILABLE=@FALSE WHERE APARTSERIAL.AID=@ID");
												c.AddInParameter("@ID", DbType.Guid, (Guid)o);
												c.AddInParameter("@FALSE", DbType.Boolean, false);
												// Each update is given _tr, so it belongs to the
												// same transaction as the schema number write and is
												// undone with it on rollback.
												DBUtil.DB.ExecuteNonQuery(c, _tr);
											}

										}
										finally
										{
											// Closes the reader when an exception escapes before
											// the explicit Close above; on the normal path this
											// runs after that Close as well.
											if (dr != null)
												dr.Close();
										}

										iNewSchema = 12;
									}

									// There is no < 13 step, so a database stored at 12 or at 13
									// enters here; both end at 14 once the Object.Workorder.Close
									// right has been granted.
									if (iNewSchema < 14)
									{
										AddNewUserRightToAllSecurityGroups("Object.Workorder.Close", SecurityLevelTypes.ReadWriteDelete);
										iNewSchema = 14;
									}

									// Likewise there is no < 15 step, so 14 and 15 both enter
									// here. The statement deletes serial rows whose number
									// compares equal to a single space.
									if (iNewSchema < 16)
									{
										//Fix for blank serial numbers
										DDL("DELETE FROM APARTSERIAL WHERE ASERIALNUMBER=' ' ");
										iNewSchema = 16;
									}

									// Resets the stored toolbar layout size for one form name. The
									// column written here is dropped by the < 83 step, so within
									// one run this update must come before that drop, which the
									// ascending ladder guarantees.
									if (iNewSchema < 17)
									{
										//need to reset this one again - dang it
										DDLNoUpper("UPDATE AUIUSERFORMSETTING SET ATOOLBARMANAGERLAYOUTSIZE=0 WHERE AFORMNAME='UnitMeterReading' ");
										iNewSchema = 17;
									}


									// Drops ten custom columns and the client request tables.
									// Order matters: the child tables go first, then the foreign
									// key that AWORKORDERSERVICE holds into ACLIENTSERVICEREQUEST,
									// and only then the parent table, which cannot be dropped
									// while a constraint still references it. Firebird writes
									// ALTER TABLE ... DROP without the COLUMN keyword; the SQL
									// Server ladder uses DROP COLUMN.
									if (iNewSchema < 18)
									{
										//ditch client service request system

										//custom fields
										DDL("ALTER TABLE aworkorder DROP ACUSTOM1");
										DDL("ALTER TABLE aworkorder DROP ACUSTOM2");
										DDL("ALTER TABLE aworkorder DROP ACUSTOM3");
										DDL("ALTER TABLE aworkorder DROP ACUSTOM4");
										DDL("ALTER TABLE aworkorder DROP ACUSTOM5");
										DDL("ALTER TABLE aworkorder DROP ACUSTOM6");
										DDL("ALTER TABLE aworkorder DROP ACUSTOM7");
										DDL("ALTER TABLE aworkorder DROP ACUSTOM8");
										DDL("ALTER TABLE aworkorder DROP ACUSTOM9");
										DDL("ALTER TABLE aworkorder DROP ACUSTOM0");



										//delete the client request tables

										DDL("DROP TABLE ACLIENTREQUESTPART");
										DDL("DROP TABLE ACLIENTREQUESTTECH");
										DDL("DROP TABLE ACLIENTSERVICEREQUESTITEM");
										DDL("ALTER TABLE AWORKORDERSERVICE DROP CONSTRAINT FK_AWORKORDERSERVICE_ACLIENTSER");
										DDL("DROP TABLE ACLIENTSERVICEREQUEST");



										iNewSchema = 18;
									}
									// Recreates ACLIENTSERVICEREQUEST with a new column set, so
									// any database that passed the < 18 step gets the table back
									// empty. Here ACLIENTID is nullable while the SQL Server
									// ladder declares it NOT NULL; the three foreign keys require
									// any non-null client, unit or work order item ID to exist.
									if (iNewSchema < 19)
									{
										//add the client service request table back in
										DDL(@"CREATE TABLE ACLIENTSERVICEREQUEST ( 
aID D_GUID NOT NULL, 
ACREATED TIMESTAMP, 
AMODIFIED TIMESTAMP, 
ACREATOR D_GUID, 
AMODIFIER D_GUID, 
ATITLE VARCHAR(255) CHARACTER SET UNICODE_FSS NOT NULL COLLATE UNICODE_FSS, 
ADETAILS D_MEMO, 
ACLIENTID D_GUID, 
AUNITID D_GUID, 
AWORKORDERITEMID D_GUID, 
ASTATUS SMALLINT NOT NULL, 
APRIORITY SMALLINT NOT NULL, 
ACLIENTREF VARCHAR(255) CHARACTER SET UNICODE_FSS NOT NULL COLLATE UNICODE_FSS
 ); ");
										// The primary key gets its own named constraint before the
										// foreign keys are added.
										DDL("ALTER TABLE ACLIENTSERVICEREQUEST ADD CONSTRAINT PK_CLNTSRVREQ PRIMARY KEY (AID);");

										DDL("ALTER TABLE ACLIENTSERVICEREQUEST ADD CONSTRAINT FK_ACLIENTID FOREIGN KEY (ACLIENTID) REFERENCES ACLIENT(AID);");
										DDL("ALTER TABLE ACLIENTSERVICEREQUEST ADD CONSTRAINT FK_AUNITID FOREIGN KEY (AUNITID) REFERENCES AUNIT(AID);");
										DDL("ALTER TABLE ACLIENTSERVICEREQUEST ADD CONSTRAINT FK_AWOITEMID FOREIGN KEY (AWORKORDERITEMID) REFERENCES AWORKORDERITEM(AID);");

										iNewSchema = 19;
									}

									if (iNewSchema < 20)
									{
										//nothing
										iNewSchema = 20;
									}

									if (iNewSchema < 21)
									{
										// Sets the stored explorer bar layout size to zero on
										// every row, with no WHERE. The same reset recurs at the <
										// 68, < 70, < 106, < 120 and < 133 steps and in the iStart
										// < 119 block, so one run from a low number may repeat it
										// several times, always writing zero.
										DDL("UPDATE AUIEXPLORERBARLAYOUT SET ALAYOUTSIZE=0");
										iNewSchema = 21;
									}


									if (iNewSchema < 22)
									{
										//nothing				
										iNewSchema = 22;
									}

									if (iNewSchema < 23)
									{
										DDLNoUpper("UPDATE AUIUSERFORMSETTING SET ATOOLBARMANAGERLAYOUTSIZE=0 WHERE AFORMNAME='MemoReader'");
										iNewSchema = 23;
									}

									if (iNewSchema < 24)
									{
										DDLNoUpper("UPDATE AUIUSERFORMSETTING SET ATOOLBARMANAGERLAYOUTSIZE=0 WHERE AFORMNAME='PartInfo'");
										iNewSchema = 24;
									}

									if (iNewSchema < 25)
									{
										//nothing
										iNewSchema = 25;
									}

									// Repeats the resets from the < 17, < 23 and < 24 steps and
									// adds one more form name, so databases that had already
									// passed those steps get them once more.
									if (iNewSchema < 26)
									{
										DDLNoUpper("UPDATE AUIUSERFORMSETTING SET ATOOLBARMANAGERLAYOUTSIZE=0 WHERE AFORMNAME='ServiceBank'");
										DDLNoUpper("UPDATE AUIUSERFORMSETTING SET ATOOLBARMANAGERLAYOUTSIZE=0 WHERE AFORMNAME='UnitMeterReading' ");
										DDLNoUpper("UPDATE AUIUSERFORMSETTING SET ATOOLBARMANAGERLAYOUTSIZE=0 WHERE AFORMNAME='MemoReader'");
										DDLNoUpper("UPDATE AUIUSERFORMSETTING SET ATOOLBARMANAGERLAYOUTSIZE=0 WHERE AFORMNAME='PartInfo'");
										iNewSchema = 26;
									}

									if (iNewSchema < 27)
									{
										//nothing
										iNewSchema = 27;
									}

									if (iNewSchema < 28)
									{
										//nothing
										iNewSchema = 28;
									}


									// Replaces the unique map index with one that also covers
									// AINTEGRATIONID. Before, an object of a given ID and type
									// could appear once in the whole table; after, it may appear
									// once per integration, so two integrations can each map the
									// same object. The drop must come first because the new index
									// reuses the name.
									if (iNewSchema < 29)
									{
										//new integration tracking system
										//schema changes
										DDL("DROP INDEX IDX_AINTEGRATIONMAP2");
										DDL("CREATE UNIQUE INDEX IDX_AINTEGRATIONMAP2 ON AINTEGRATIONMAP(AROOTOBJECTID,AROOTOBJECTTYPE,AINTEGRATIONID);");

										iNewSchema = 29;
									}


									if (iNewSchema < 30)
									{
										//nothing
										iNewSchema = 30;
									}


									// Firebird decimals stop at precision 18, so these are
									// DECIMAL(18,5) where SQL Server uses (19,5). NOT NULL with a
									// DEFAULT means an insert that omits these columns stores 0
									// for each rate, 1 for the loan quantity and 0 for ARATE.
									if (iNewSchema < 31)
									{
										//Added four new fields for loaner rates
										//and one for loaner item quantity.
										DDL("ALTER TABLE ALOANITEM ADD ARATEHOUR DECIMAL(18,5) DEFAULT 0 NOT NULL");
										DDL("ALTER TABLE ALOANITEM ADD ARATEHALFDAY DECIMAL(18,5) DEFAULT 0 NOT NULL");
										DDL("ALTER TABLE ALOANITEM ADD ARATEDAY DECIMAL(18,5) DEFAULT 0 NOT NULL");
										DDL("ALTER TABLE ALOANITEM ADD ARATEWEEK DECIMAL(18,5) DEFAULT 0 NOT NULL");
										DDL("ALTER TABLE ALOANITEM ADD ARATEMONTH DECIMAL(18,5) DEFAULT 0 NOT NULL");
										DDL("ALTER TABLE ALOANITEM ADD ARATEYEAR DECIMAL(18,5) DEFAULT 0 NOT NULL");


										DDL("ALTER TABLE AWORKORDERITEMLOAN ADD AQUANTITY DECIMAL(18,5) DEFAULT 1 NOT NULL");
										DDL("ALTER TABLE AWORKORDERITEMLOAN ADD ARATE SMALLINT DEFAULT 0 NOT NULL");



										iNewSchema = 31;
									}

									if (iNewSchema < 32)
									{
										//Nothing
										iNewSchema = 32;
									}

									if (iNewSchema < 33)
									{
										//Nothing
										iNewSchema = 33;
									}

									if (iNewSchema < 34)
									{
										//Nothing
										iNewSchema = 34;
									}


									if (iNewSchema < 35)
									{
										//Nothing
										iNewSchema = 35;
									}

									if (iNewSchema < 36)
									{
										//Nothing
										iNewSchema = 36;
									}


									if (iNewSchema < 37)
									{
										//Nothing
										iNewSchema = 37;
									}


									if (iNewSchema < 38)
									{
										//Nothing
										iNewSchema = 38;
									}


									if (iNewSchema < 39)
									{
										//Nothing
										iNewSchema = 39;
									}


									// Deletes per-warehouse inventory rows whose four quantities
									// are all zero, then drops AACTIVE. A row with any nonzero
									// figure, say 2 on hand and everything else 0, is kept.
									if (iNewSchema < 40)
									{
										//clean the inventory
										DDL("DELETE FROM APARTBYWAREHOUSEINVENTORY WHERE  AQUANTITYONHAND=0 AND AQUANTITYONORDER=0 AND AMINSTOCKLEVEL=0 AND AQTYONORDERCOMMITTED=0 ");
										DDL("ALTER TABLE APARTBYWAREHOUSEINVENTORY DROP AACTIVE");
										iNewSchema = 40;
									}


									if (iNewSchema < 41)
									{
										//Nothing
										iNewSchema = 41;
									}


									// The MRU table gets neither a primary key nor an index in
									// this step.
									if (iNewSchema < 42)
									{
										//MRU table
										DDL(@"CREATE TABLE AUSERMRU ( 
	AID D_GUID NOT NULL, 
	ACREATED TIMESTAMP, 
	AUSERID D_GUID, 
	AOBJECTID D_GUID, 
	AOBJECTTYPE SMALLINT NOT NULL
); ");

										iNewSchema = 42;
									}


									if (iNewSchema < 43)
									{
										//Nothing
										iNewSchema = 43;
									}


									// Adds a NOT NULL user column whose default is a fixed GUID
									// literal; the < 57 step later drops it and re-adds it as
									// nullable with the same default.
									if (iNewSchema < 44)
									{
										//Add schedule user group field
										DDL("ALTER TABLE AUSER ADD ALASTSCHEDGROUPID D_GUID DEFAULT '{A51ECBE7-792F-45bc-A88D-B16E7E6B1CDD}' NOT NULL");
										iNewSchema = 44;
									}

									// Drops the two old template columns before adding
									// ATEMPLATEDESCRIPTION; values held in the dropped columns are
									// not copied anywhere.
									if (iNewSchema < 45)
									{
										DDL("ALTER TABLE AWORKORDER DROP ATEMPLATE");
										DDL("ALTER TABLE AWORKORDER DROP ATEMPLATEID");
										//Convert the workorder template description to be an actual binder template
										//Description will now only be used for selector

										DDL("ALTER TABLE AWORKORDER ADD ATEMPLATEDESCRIPTION VARCHAR(255) CHARACTER SET UNICODE_FSS COLLATE UNICODE_FSS");
										iNewSchema = 45;
									}

									// Replaces per-type template columns on users, clients, the
									// global row and regions with one ADEFAULTSERVICETEMPLATEID
									// per table, each a foreign key into AWORKORDER. Each ADD
									// precedes its constraint, which needs the column. Regions
									// lose their three columns and get no replacement, and
									// ACLIENT.ASERVICETEMPLATEID is dropped without its values
									// being carried over.
									if (iNewSchema < 46)
									{
										//Uploaded template column
										//Workorder guid
										//Clean up template values as they are no longer in a required form
										//To implement a new template system
										DDL("ALTER TABLE AUSER DROP AWORKORDERTEMPLATE");
										DDL("ALTER TABLE AUSER DROP AQUOTETEMPLATE");
										DDL("ALTER TABLE AUSER DROP APURCHASEORDERTEMPLATE");
										DDL("ALTER TABLE AUSER ADD ADEFAULTSERVICETEMPLATEID D_GUID COLLATE ASCII");
										DDL("ALTER TABLE AUSER ADD CONSTRAINT FK_USERTEMPLATE FOREIGN KEY (ADEFAULTSERVICETEMPLATEID) REFERENCES AWORKORDER(AID);");

										DDL("ALTER TABLE ACLIENT DROP ASERVICETEMPLATEID");
										DDL("ALTER TABLE ACLIENT ADD ADEFAULTSERVICETEMPLATEID D_GUID COLLATE ASCII");
										DDL("ALTER TABLE ACLIENT ADD CONSTRAINT FK_CLIENTTEMPLATE FOREIGN KEY (ADEFAULTSERVICETEMPLATEID) REFERENCES AWORKORDER(AID);");

										DDL("ALTER TABLE AGLOBAL DROP AWORKORDERTEMPLATE");
										DDL("ALTER TABLE AGLOBAL DROP AQUOTETEMPLATE");
										DDL("ALTER TABLE AGLOBAL DROP APURCHASEORDERTEMPLATE");
										DDL("ALTER TABLE AGLOBAL ADD ADEFAULTSERVICETEMPLATEID D_GUID COLLATE ASCII");
										DDL("ALTER TABLE AGLOBAL ADD CONSTRAINT FK_GLOBALTEMPLATE FOREIGN KEY (ADEFAULTSERVICETEMPLATEID) REFERENCES AWORKORDER(AID);");


										DDL("ALTER TABLE AREGION DROP AWORKORDERTEMPLATE");
										DDL("ALTER TABLE AREGION DROP AQUOTETEMPLATE");
										DDL("ALTER TABLE AREGION DROP APURCHASEORDERTEMPLATE");

										iNewSchema = 46;
									}


									if (iNewSchema < 47)
									{
										//Nothing
										iNewSchema = 47;
									}


									// Adds the same eight contact columns to clients, vendors and
									// head offices. They start empty; after commit the iStart < 49
									// pass fills them from the old contact rows, and the iStart <
									// 48 pass adds their labels, naming Phone1 to Phone5 Business,
									// Fax, Home, Mobile and Pager.
									if (iNewSchema < 48)
									{
										//Add contact fields
										DDL("ALTER TABLE ACLIENT ADD ACONTACTNOTES D_MEMO");
										DDL("ALTER TABLE ACLIENT ADD ACONTACT VARCHAR(500) CHARACTER SET UNICODE_FSS COLLATE UNICODE_FSS");
										DDL("ALTER TABLE ACLIENT ADD APHONE1 VARCHAR(255) CHARACTER SET UNICODE_FSS COLLATE UNICODE_FSS");
										DDL("ALTER TABLE ACLIENT ADD APHONE2 VARCHAR(255) CHARACTER SET UNICODE_FSS COLLATE UNICODE_FSS");
										DDL("ALTER TABLE ACLIENT ADD APHONE3 VARCHAR(255) CHARACTER SET UNICODE_FSS COLLATE UNICODE_FSS");
										DDL("ALTER TABLE ACLIENT ADD APHONE4 VARCHAR(255) CHARACTER SET UNICODE_FSS COLLATE UNICODE_FSS");
										DDL("ALTER TABLE ACLIENT ADD APHONE5 VARCHAR(255) CHARACTER SET UNICODE_FSS COLLATE UNICODE_FSS");
										DDL("ALTER TABLE ACLIENT ADD AEMAIL VARCHAR(255) CHARACTER SET UNICODE_FSS COLLATE UNICODE_FSS");

										DDL("ALTER TABLE AVENDOR ADD ACONTACTNOTES D_MEMO");
										DDL("ALTER TABLE AVENDOR ADD ACONTACT VARCHAR(500) CHARACTER SET UNICODE_FSS COLLATE UNICODE_FSS");
										DDL("ALTER TABLE AVENDOR ADD APHONE1 VARCHAR(255) CHARACTER SET UNICODE_FSS COLLATE UNICODE_FSS");
										DDL("ALTER TABLE AVENDOR ADD APHONE2 VARCHAR(255) CHARACTER SET UNICODE_FSS COLLATE UNICODE_FSS");
										DDL("ALTER TABLE AVENDOR ADD APHONE3 VARCHAR(255) CHARACTER SET UNICODE_FSS COLLATE UNICODE_FSS");
										DDL("ALTER TABLE AVENDOR ADD APHONE4 VARCHAR(255) CHARACTER SET UNICODE_FSS COLLATE UNICODE_FSS");
										DDL("ALTER TABLE AVENDOR ADD APHONE5 VARCHAR(255) CHARACTER SET UNICODE_FSS COLLATE UNICODE_FSS");
										DDL("ALTER TABLE AVENDOR ADD AEMAIL VARCHAR(255) CHARACTER SET UNICODE_FSS COLLATE UNICODE_FSS");

										DDL("ALTER TABLE AHEADOFFICE ADD ACONTACTNOTES D_MEMO");
										DDL("ALTER TABLE AHEADOFFICE ADD ACONTACT VARCHAR(500) CHARACTER SET UNICODE_FSS COLLATE UNICODE_FSS");
										DDL("ALTER TABLE AHEADOFFICE ADD APHONE1 VARCHAR(255) CHARACTER SET UNICODE_FSS COLLATE UNICODE_FSS");
										DDL("ALTER TABLE AHEADOFFICE ADD APHONE2 VARCHAR(255) CHARACTER SET UNICODE_FSS COLLATE UNICODE_FSS");
										DDL("ALTER TABLE AHEADOFFICE ADD APHONE3 VARCHAR(255) CHARACTER SET UNICODE_FSS COLLATE UNICODE_FSS");
										DDL("ALTER TABLE AHEADOFFICE ADD APHONE4 VARCHAR(255) CHARACTER SET UNICODE_FSS COLLATE UNICODE_FSS");
										DDL("ALTER TABLE AHEADOFFICE ADD APHONE5 VARCHAR(255) CHARACTER SET UNICODE_FSS COLLATE UNICODE_FSS");
										DDL("ALTER TABLE AHEADOFFICE ADD AEMAIL VARCHAR(255) CHARACTER SET UNICODE_FSS COLLATE UNICODE_FSS");

										iNewSchema = 48;
									}



									// No schema work here; the number 49 exists so that the iStart
									// < 49 test can select the contact conversion, which runs only
									// after the columns added at 48 have been committed.
									if (iNewSchema < 49)
									{
										//contacts are converted after the schema update
										iNewSchema = 49;
									}


									// Adds follow-up fields to schedule markers with an index on
									// AFOLLOWID, then resets the stored toolbar layout size of the
									// ClientInfo form.
									if (iNewSchema < 50)
									{
										DDL("ALTER TABLE ASCHEDULEMARKER ADD AFOLLOWID D_GUID COLLATE ASCII");
										DDL("ALTER TABLE ASCHEDULEMARKER ADD AFOLLOWTYPE SMALLINT");
										DDL("CREATE INDEX IDX_FOLLOWID ON ASCHEDULEMARKER(AFOLLOWID);");
										DDLNoUpper("UPDATE AUIUSERFORMSETTING SET ATOOLBARMANAGERLAYOUTSIZE=0 WHERE AFORMNAME='ClientInfo'");

										iNewSchema = 50;
									}

									if (iNewSchema < 51)
									{

										DDLNoUpper("UPDATE AUIUSERFORMSETTING SET ATOOLBARMANAGERLAYOUTSIZE=0 WHERE AFORMNAME='WorkorderInfo'");
										DDLNoUpper("UPDATE AUIUSERFORMSETTING SET ATOOLBARMANAGERLAYOUTSIZE=0 WHERE AFORMNAME='HeadOfficeInfo'");
										DDLNoUpper("UPDATE AUIUSERFORMSETTING SET ATOOLBARMANAGERLAYOUTSIZE=0 WHERE AFORMNAME='UnitInfo'");
										DDLNoUpper("UPDATE AUIUSERFORMSETTING SET ATOOLBARMANAGERLAYOUTSIZE=0 WHERE AFORMNAME='VendorInfo'");
										DDLNoUpper("UPDATE AUIUSERFORMSETTING SET ATOOLBARMANAGERLAYOUTSIZE=0 WHERE AFORMNAME='ContractInfo'");
										iNewSchema = 51;
									}


									if (iNewSchema < 52)
									{
										//Nothing
										iNewSchema = 52;
									}

									if (iNewSchema < 53)
									{
										//Nothing
										iNewSchema = 53;
									}

									// Deletes right rows by exact name; each equality matches only
									// that string, so rows named Object.ClientRequestPart go while
									// any longer name sharing that prefix stays.
									if (iNewSchema < 54)
									{
										//remove meaningless rights
										DDLNoUpper("DELETE FROM AUSERRIGHT WHERE ARIGHT='Object.ClientRequestPart'");
										DDLNoUpper("DELETE FROM AUSERRIGHT WHERE ARIGHT='Object.ClientRequestTech'");
										DDLNoUpper("DELETE FROM AUSERRIGHT WHERE ARIGHT='Object.ClientServiceRequestItem'");
										DDLNoUpper("DELETE FROM AUSERRIGHT WHERE ARIGHT='Object.ContractPart'");
										iNewSchema = 54;

									}

									if (iNewSchema < 55)
									{
										DDLNoUpper("DELETE FROM AUSERRIGHT WHERE ARIGHT='Object.UserRight'");
										iNewSchema = 55;
									}

									if (iNewSchema < 56)
									{
										//Nothing
										iNewSchema = 56;
									}

									// Drops and re-adds ALASTSCHEDGROUPID without NOT NULL, so
									// every value stored in the column since the < 44 step is
									// discarded and the column comes back with only its default
									// definition.
									if (iNewSchema < 57)
									{
										//add a chance to update the users last schedule group preference
										DDL("ALTER TABLE AUSER DROP ALASTSCHEDGROUPID");
										DDL("ALTER TABLE AUSER ADD ALASTSCHEDGROUPID D_GUID DEFAULT '{A51ECBE7-792F-45bc-A88D-B16E7E6B1CDD}'");
										iNewSchema = 57;
									}



									if (iNewSchema < 58)
									{
										//Nothing
										iNewSchema = 58;
									}

									if (iNewSchema < 59)
									{
										//Nothing
										iNewSchema = 59;
									}

									if (iNewSchema < 60)
									{
										//Nothing
										iNewSchema = 60;
									}

									// Adds a region column with a fixed GUID default, and a
									// foreign key into AREGION, to seven tables; every non-null
									// value must then exist in AREGION. After commit, the iStart <
									// 61 pass writes that same GUID into these tables and into
									// AWORKORDER.AREGIONID.
									if (iNewSchema < 61)
									{
										//add region ID to stuff
										//and client region notify location information etc

										DDL("ALTER TABLE ACONTRACT ADD AREGIONID D_GUID DEFAULT '{8236E8D1-CAB1-4797-9C34-93861954AE6A}'");
										DDL("ALTER TABLE ACONTRACT ADD CONSTRAINT FK_CONTRACTREGION FOREIGN KEY (AREGIONID) REFERENCES AREGION(AID);");

										DDL("ALTER TABLE ALOANITEM ADD AREGIONID D_GUID DEFAULT '{8236E8D1-CAB1-4797-9C34-93861954AE6A}'");
										DDL("ALTER TABLE ALOANITEM ADD CONSTRAINT FK_LOANREGION FOREIGN KEY (AREGIONID) REFERENCES AREGION(AID);");

										DDL("ALTER TABLE ADISPATCHZONE ADD AREGIONID D_GUID DEFAULT '{8236E8D1-CAB1-4797-9C34-93861954AE6A}'");
										DDL("ALTER TABLE ADISPATCHZONE ADD CONSTRAINT FK_ZONEREGION FOREIGN KEY (AREGIONID) REFERENCES AREGION(AID);");

										DDL("ALTER TABLE APROJECT ADD AREGIONID D_GUID DEFAULT '{8236E8D1-CAB1-4797-9C34-93861954AE6A}'");
										DDL("ALTER TABLE APROJECT ADD CONSTRAINT FK_PROJECTREGION FOREIGN KEY (AREGIONID) REFERENCES AREGION(AID);");

										DDL("ALTER TABLE ARATE ADD AREGIONID D_GUID DEFAULT '{8236E8D1-CAB1-4797-9C34-93861954AE6A}'");
										DDL("ALTER TABLE ARATE ADD CONSTRAINT FK_RATEREGION FOREIGN KEY (AREGIONID) REFERENCES AREGION(AID);");

										DDL("ALTER TABLE AREPORT ADD AREGIONID D_GUID DEFAULT '{8236E8D1-CAB1-4797-9C34-93861954AE6A}'");
										DDL("ALTER TABLE AREPORT ADD CONSTRAINT FK_REPORTREGION FOREIGN KEY (AREGIONID) REFERENCES AREGION(AID);");

										DDL("ALTER TABLE APARTWAREHOUSE ADD AREGIONID D_GUID DEFAULT '{8236E8D1-CAB1-4797-9C34-93861954AE6A}'");
										DDL("ALTER TABLE APARTWAREHOUSE ADD CONSTRAINT FK_WHSREGION FOREIGN KEY (AREGIONID) REFERENCES AREGION(AID);");
										iNewSchema = 61;
									}



									// Creates the wiki page and file tables, each keyed by AID and
									// indexed by AROOTOBJECTID. AROOTOBJECTTYPE is stored beside
									// the ID, but the index covers the ID alone.
									if (iNewSchema < 62)
									{
										//Embedded files capability (attach files within GarroNex)

										DDL(@"CREATE TABLE AWIKIPAGE (
	AID D_GUID NOT NULL,
	ACREATED TIMESTAMP,
	AMODIFIED TIMESTAMP,
	ACREATOR D_GUID,
	AMODIFIER D_GUID,
	AROOTOBJECTID D_GUID NOT NULL,
	AROOTOBJECTTYPE SMALLINT NOT NULL,
	ATITLE VARCHAR(255) CHARACTER SET UNICODE_FSS NOT NULL COLLATE UNICODE_FSS,
	AWOBJECT BLOB SEGMENT SIZE 1,
	AWOBJECTSIZE INTEGER,
	AINTERNALONLY D_BOOL NOT NULL
); ");
										DDL("ALTER TABLE AWIKIPAGE ADD CONSTRAINT PK_WIK PRIMARY KEY (AID); ");
										DDL("CREATE INDEX IDX_AWIKI1 ON AWIKIPAGE(AROOTOBJECTID); ");


										DDL(@"CREATE TABLE AFILE (
	AID D_GUID NOT NULL,
	ACREATED TIMESTAMP,
	AMODIFIED TIMESTAMP,
	ACREATOR D_GUID,
	AMODIFIER D_GUID,
	AROOTOBJECTID D_GUID NOT NULL,
	AROOTOBJECTTYPE SMALLINT NOT NULL,
	AFILETYPE SMALLINT NOT NULL,
	ANAME VARCHAR(255) CHARACTER SET UNICODE_FSS NOT NULL COLLATE UNICODE_FSS,
	AFILESIZE INTEGER,
	AFOBJECT BLOB SEGMENT SIZE 1,
	AFOBJECTSIZE INTEGER
); ");
										DDL("ALTER TABLE AFILE ADD CONSTRAINT PK_AFILE PRIMARY KEY (AID); ");
										DDL("CREATE INDEX IDX_AFILE1 ON AFILE(AROOTOBJECTID); ");

										iNewSchema = 62;
									}

									// Granted in a step of its own, after the tables created by
									// the < 62 step exist.
									if (iNewSchema < 63)
									{
										AddNewUserRightToAllSecurityGroups("Object.WikiPage", SecurityLevelTypes.ReadWriteDelete);
										AddNewUserRightToAllSecurityGroups("Object.AyaFile", SecurityLevelTypes.ReadWriteDelete);
										iNewSchema = 63;
									}

									// Adds the size limit column with no value; the iStart < 64
									// pass after commit sets it to 50 on every AGLOBAL row.
									if (iNewSchema < 64)
									{
										DDL("ALTER TABLE AGLOBAL ADD AMAXFILESIZEMB INTEGER");
										iNewSchema = 64;
									}

									if (iNewSchema < 65)
									{
										//Nothing
										iNewSchema = 65;
									}

									if (iNewSchema < 66)
									{
										AddNewUserRightToAllSecurityGroups("Object.GlobalWikiPage", SecurityLevelTypes.ReadWriteDelete);
										iNewSchema = 66;
									}

									if (iNewSchema < 67)
									{
										//Nothing
										iNewSchema = 67;
									}

									// Zeroes every stored form toolbar size and every explorer bar
									// layout size, with no WHERE on either; the < 70 step repeats
									// both statements.
									if (iNewSchema < 68)
									{
										//To force reset of toolbar layouts due to addition of new tools to metropolis toolbars
										DDLNoUpper("UPDATE AUIUSERFORMSETTING SET ATOOLBARMANAGERLAYOUTSIZE=0");
										DDL("UPDATE AUIEXPLORERBARLAYOUT SET ALAYOUTSIZE=0");

										iNewSchema = 68;
									}



									if (iNewSchema < 69)
									{
										//Nothing
										iNewSchema = 69;
									}

									if (iNewSchema < 70)
									{
										//To force reset of toolbar layouts due to addition of new tools to metropolis toolbars
										DDLNoUpper("UPDATE AUIUSERFORMSETTING SET ATOOLBARMANAGERLAYOUTSIZE=0");
										DDL("UPDATE AUIEXPLORERBARLAYOUT SET ALAYOUTSIZE=0");
										iNewSchema = 70;
									}

									// Creates the client notification event table and adds the
									// region notification settings. Flag columns are NOT NULL with
									// default 0, message columns use D_MEMO and
									// ANOTIFYWOFOLLOWUPDAYS defaults to 10. AREPLYTOEMAIL is NOT
									// NULL with its own default and is overwritten for every
									// region by the iStart < 71 pass; ACLIENT.ASENDNOTIFICATIONS
									// defaults to 1.
									if (iNewSchema < 71)
									{
										//Client notification ~ TaskM2001
										//In GarroNex, regions will require the following fields and cmds
										//Email address settings
										//Reply to
										//WBI url

										//Client notification event table
										DDL(@"CREATE TABLE ACLIENTNOTIFYEVENT ( 
	AID D_GUID NOT NULL, 
	ACREATED TIMESTAMP, 
	AMODIFIED TIMESTAMP, 
	ACREATOR D_GUID, 
	AMODIFIER D_GUID, 
	ACLIENTID D_GUID NOT NULL, 
	ADELIVERAFTER TIMESTAMP, 
	AOBJECT BLOB SEGMENT SIZE 1,
  AOBJECTSIZE INTEGER
); ");

										//Add client ID field and region fields (including CSR)
										DDL("ALTER TABLE ANOTIFYDELIVERYLOG ADD ATOCLIENTID D_GUID");
										DDL(@"ALTER TABLE AREGION ADD ACLIENTNOTIFICATION D_BOOL DEFAULT 0 NOT NULL");
										DDL(@"ALTER TABLE AREGION ADD AREPLYTOEMAIL VARCHAR(512) CHARACTER SET UNICODE_FSS DEFAULT '' NOT NULL COLLATE UNICODE_FSS");
										DDL(@"ALTER TABLE AREGION ADD AWBIURL VARCHAR(512) CHARACTER SET UNICODE_FSS COLLATE UNICODE_FSS");
										DDL(@"ALTER TABLE AREGION ADD ANOTIFYCSRACCEPTED D_BOOL DEFAULT 0 NOT NULL");
										DDL(@"ALTER TABLE AREGION ADD ANOTIFYCSRMSG D_MEMO");
										DDL(@"ALTER TABLE AREGION ADD ANOTIFYCSRREJECTED D_BOOL DEFAULT 0 NOT NULL");
										DDL(@"ALTER TABLE AREGION ADD ANOTIFYCSRREJECTMSG D_MEMO");
										DDL(@"ALTER TABLE AREGION ADD ANOTIFYNEWWO D_BOOL DEFAULT 0 NOT NULL");
										DDL(@"ALTER TABLE AREGION ADD ANOTIFYNEWWOMSG D_MEMO");
										DDL(@"ALTER TABLE AREGION ADD ANOTIFYWOSTATUS D_BOOL DEFAULT 0 NOT NULL");
										DDL(@"ALTER TABLE AREGION ADD ANOTIFYWOSTATMSG D_MEMO");
										DDL(@"ALTER TABLE AREGION ADD ANOTIFYWOSTATUSID D_GUID");
										DDL(@"ALTER TABLE AREGION ADD ANOTIFYWOCLOSED D_BOOL DEFAULT 0 NOT NULL");
										DDL(@"ALTER TABLE AREGION ADD ANOTIFYWOCLOSEDMSG D_MEMO");
										DDL(@"ALTER TABLE AREGION ADD ANOTIFYWOCLOSEDATTACHWO D_BOOL DEFAULT 0 NOT NULL");
										DDL(@"ALTER TABLE AREGION ADD ANOTIFYWOCLOSEDRPT D_GUID");
										DDL(@"ALTER TABLE AREGION ADD ANOTIFYWOFOLLOWUP D_BOOL DEFAULT 0 NOT NULL");
										DDL(@"ALTER TABLE AREGION ADD ANOTIFYWOFOLLOWUPMSG D_MEMO");
										DDL(@"ALTER TABLE AREGION ADD ANOTIFYWOFOLLOWUPDAYS INTEGER DEFAULT 10");

										//Client send notifications bit
										DDL(@"ALTER TABLE ACLIENT ADD ASENDNOTIFICATIONS D_BOOL DEFAULT 1 NOT NULL");

										//user rights
										//Nothing needed as clients and everything else are inuse
										iNewSchema = 71;


									}


									if (iNewSchema < 72)
									{
										//Nothing
										iNewSchema = 72;
									}

									if (iNewSchema < 73)
									{
										//Nothing
										iNewSchema = 73;
									}

									// Adds an optional project link to purchase orders; any
									// non-null APROJECTID must exist in APROJECT because of the
									// foreign key added next.
									if (iNewSchema < 74)
									{
										//Add projetcid to POs
										DDL(@"ALTER TABLE APURCHASEORDER ADD APROJECTID D_GUID");
										DDL(@"ALTER TABLE APURCHASEORDER ADD CONSTRAINT FK_POPROJECT FOREIGN KEY (APROJECTID) REFERENCES APROJECT(AID);");
										//user rights
										//Nothing needed as projects and everything else are inuse
										iNewSchema = 74;
									}


									// Four free-text columns on units and two on purchase order
									// receipts, all nullable; the iStart < 75 pass adds their
									// labels.
									if (iNewSchema < 75)
									{
										//Add serial TEXT fields
										DDL(@"ALTER TABLE AUNIT ADD ATEXT1 VARCHAR(255) CHARACTER SET UNICODE_FSS COLLATE UNICODE_FSS");
										DDL(@"ALTER TABLE AUNIT ADD ATEXT2 VARCHAR(255) CHARACTER SET UNICODE_FSS COLLATE UNICODE_FSS");
										DDL(@"ALTER TABLE AUNIT ADD ATEXT3 VARCHAR(255) CHARACTER SET UNICODE_FSS COLLATE UNICODE_FSS");
										DDL(@"ALTER TABLE AUNIT ADD ATEXT4 VARCHAR(255) CHARACTER SET UNICODE_FSS COLLATE UNICODE_FSS");
										DDL(@"ALTER TABLE APURCHASEORDERRECEIPT ADD ATEXT1 VARCHAR(255) CHARACTER SET UNICODE_FSS COLLATE UNICODE_FSS");
										DDL(@"ALTER TABLE APURCHASEORDERRECEIPT ADD ATEXT2 VARCHAR(255) CHARACTER SET UNICODE_FSS COLLATE UNICODE_FSS");
										iNewSchema = 75;
									}

									// Adds an optional service bank link to travel items, checked
									// by a foreign key into ASERVICEBANK.
									if (iNewSchema < 76)
									{
										//Add servicebank loan for service users
										DDL(@"ALTER TABLE AWORKORDERITEMTRAVEL ADD ASERVICEBANKID D_GUID");
										DDL(@"ALTER TABLE AWORKORDERITEMTRAVEL ADD CONSTRAINT FK_WOIT_SBANK FOREIGN KEY (ASERVICEBANKID) REFERENCES ASERVICEBANK(AID);");
										iNewSchema = 76;
									}

									if (iNewSchema < 77)
									{
										//nothing
										iNewSchema = 77;
									}

									// NOT NULL with DEFAULT 60 gives both spans 60 minutes
									// whenever an insert omits them; the description text added by
									// the iStart < 78 pass calls 0 off.
									if (iNewSchema < 78)
									{
										//Labor and travel default minutes on global and user
										DDL(@"ALTER TABLE AGLOBAL ADD aLaborSchedUserDfltTimeSpan INTEGER DEFAULT 60 NOT NULL");//0 means off
										DDL(@"ALTER TABLE AGLOBAL ADD aTravelDfltTimeSpan INTEGER DEFAULT 60 NOT NULL");
										iNewSchema = 78;
									}


									if (iNewSchema < 79)
									{
										//nothing
										iNewSchema = 79;
									}

									if (iNewSchema < 80)
									{
										//nothing
										iNewSchema = 80;
									}

									// Adds an optional security group ID to reports; no foreign
									// key is created for it.
									if (iNewSchema < 81)
									{
										//Restrict access to security group completion
										DDL(@"ALTER TABLE AREPORT ADD ASECURITYGROUPID D_GUID");
										iNewSchema = 81;
									}

									if (iNewSchema < 82)
									{
										//nothing
										iNewSchema = 82;
									}

									// Drops eight stored form geometry and toolbar columns and
									// replaces them with one memo column, ALAYOUT. Every earlier
									// step that writes ATOOLBARMANAGERLAYOUTSIZE depends on
									// running before this one, which the ladder order ensures
									// within a single call.
									if (iNewSchema < 83)
									{
										//Fix for UI remembered unit info form size and layout issue
										DDL("ALTER TABLE AUIUSERFORMSETTING DROP AFORMWIDTH");
										DDL("ALTER TABLE AUIUSERFORMSETTING DROP AFORMHEIGHT");
										DDL("ALTER TABLE AUIUSERFORMSETTING DROP ASPLITPOSITION1");
										DDL("ALTER TABLE AUIUSERFORMSETTING DROP ASPLITPOSITION2");
										DDL("ALTER TABLE AUIUSERFORMSETTING DROP ALOCATIONX");
										DDL("ALTER TABLE AUIUSERFORMSETTING DROP ALOCATIONY");
										DDL("ALTER TABLE AUIUSERFORMSETTING DROP ATOOLBARMANAGERLAYOUTSIZE");
										DDL("ALTER TABLE AUIUSERFORMSETTING DROP ATOOLBARMANAGERLAYOUTCONTENT");
										DDL("ALTER TABLE AUIUSERFORMSETTING ADD ALAYOUT D_MEMO");



										iNewSchema = 83;
									}

									if (iNewSchema < 84)
									{
										//nothing
										iNewSchema = 84;
									}

									if (iNewSchema < 85)
									{
										//nothing
										iNewSchema = 85;
									}

									if (iNewSchema < 86)
									{
										//Store user description of client request
										DDL(@"ALTER TABLE ACLIENTSERVICEREQUEST ADD AREQUESTEDBY VARCHAR(255) CHARACTER SET UNICODE_FSS COLLATE UNICODE_FSS");
										iNewSchema = 86;
									}

									if (iNewSchema < 87)
									{
										//nothing
										iNewSchema = 87;
									}

									if (iNewSchema < 88)
									{
										//nothing
										iNewSchema = 88;
									}


									if (iNewSchema < 89)
									{
										//SMTP Encryption option
										DDL(@"ALTER TABLE AGLOBAL ADD aNotifyEncryption VARCHAR(255) CHARACTER SET UNICODE_FSS COLLATE UNICODE_FSS");
										iNewSchema = 89;
									}

									// Three nullable columns on AUSER; TIMESTAMP is the Firebird
									// counterpart of the datetime used in the SQL Server ladder.
									if (iNewSchema < 90)
									{
										//Remember users most recent date ranges
										//and scheduling view choice
										DDL("ALTER TABLE AUSER ADD ALASTSCHEDSTARTDATE TIMESTAMP");
										DDL("ALTER TABLE AUSER ADD ALASTSCHEDSTOPDATE TIMESTAMP");
										DDL("ALTER TABLE AUSER ADD ALASTSCHEDVIEW SMALLINT");
										iNewSchema = 90;
									}

									if (iNewSchema < 91)
									{
										//User timezone fields
										DDL(@"ALTER TABLE AUSER ADD ATIMEZONEOFFSET DECIMAL(18,5) DEFAULT 9999 NOT NULL");
										iNewSchema = 91;
									}

									// Adds composite indexes for common lookups. Firebird has no
									// INCLUDE clause, so where the SQL Server ladder lists extra
									// columns under INCLUDE, this ladder either puts them into the
									// key, as with ANAME on AVENDOR, or leaves them out.
									if (iNewSchema < 92)
									{
										//Database optimization indexing
										DDL("CREATE INDEX IDX6_AVENDOR_CVR ON AVENDOR (AID, ANAME) ");
										DDL("CREATE INDEX IDX6_AUSRREGION ON AUSER (AID, AREGIONID)  ");
										DDL("CREATE INDEX IDX6_APROJECTIDNAME ON APROJECT (AID, ANAME) ");
										DDL("CREATE INDEX IDX6_ACLIENT_CLIENTSELECTOR ON ACLIENT (ANAME, AID, AACTIVE, AREGIONID) ");
										DDL("CREATE INDEX IDX6_ACLIENTDISPZN ON ACLIENT (AID, ADISPATCHZONEID, ANAME)  ");
										// The \t sequences are tab characters inside the column
										// list, which the SQL parser treats as plain whitespace.
										DDL("CREATE INDEX IDX6_AWORKORDER_CVR ON AWORKORDER  ( \tAWORKORDERTYPE, \tAID, \tAPROJECTID, \tAFROMPMID, \tAFROMQUOTEID, \tAWORKORDERCATEGORYID, \tACLIENTID ) ");
										DDL("CREATE INDEX IDX6_AUNITMODEL_CVR2 ON AUNITMODEL (AUNITMODELCATEGORYID, AID, AVENDORID)");
										DDL("CREATE INDEX IDX6_AUNITMODELIDVEND ON AUNITMODEL (AID,AVENDORID) ");
										DDL("CREATE INDEX IDX6_AUNIT_CVR ON AUNIT (AID,AUNITMODELID) ");
										DDL("CREATE INDEX IDX6_ACLIENTNOTIFYEVENT_CREAT ON ACLIENTNOTIFYEVENT (ACREATED) ");
										DDL("CREATE INDEX IDX6_AADDRESS_CVR ON AADDRESS (AROOTOBJECTID,AADDRESSTYPE) ");
										DDL("CREATE INDEX IDX6_AGRIDFILTER_NAME ON AGRIDFILTER (ANAME) ");
										DDL("CREATE INDEX IDX6_ASEARCHKEY ON ASEARCHKEY (AWORDID,ASOURCEOBJECTTYPE,ASOURCEOBJECTID) ");
										DDL("CREATE INDEX IDX6_ASEARCHDICTIONARY ON ASEARCHDICTIONARY (AWORD) ");
										DDL("CREATE INDEX IDX6_ASCHEDULEMARKER_CVR ON ASCHEDULEMARKER (ASTARTDATE,ASTOPDATE) ");
										DDL("CREATE INDEX IDX6_AWORKORDERSERVICE_CVR ON AWORKORDERSERVICE (AWORKORDERID, ASERVICENUMBER, ASERVICEDATE, AWORKORDERSTATUSID,AINVOICENUMBER,ACLOSEBYDATE) ");
										DDL("CREATE INDEX IDX6_AWOIOUTSIDESERVICECVR ON AWORKORDERITEMOUTSIDESERVICE (AWORKORDERITEMID,AVENDORSENTTOID,AVENDORSENTVIAID)");
										DDL("CREATE INDEX IDX6_ANOTIFYEVENT_APPLIESTO ON ANOTIFYEVENT (AAPPLIESTOUSERID) ");
										DDL("CREATE INDEX IDX6_APART_4INVENT ON APART (AID,APARTASSEMBLYID,APARTCATEGORYID,AALTERNATIVEWHOLESALERID,AWHOLESALERID,AMANUFACTURERID,APARTNUMBER,AACTIVE,ARETAIL,ACOST) ");
										DDL("CREATE INDEX IDX6_APART_CVR ON APART (AID,APARTASSEMBLYID,APARTCATEGORYID,AMANUFACTURERID) ");
										DDL("CREATE INDEX IDX6_AWORKORDERITEMPARTCVR ON AWORKORDERITEMPART (AWORKORDERITEMID,APARTSERIALID,APARTWAREHOUSEID,APARTID) ");
										DDL("CREATE INDEX IDX6_AWOISCHEDULEDUSER_CVR2 ON AWORKORDERITEMSCHEDULEDUSER (ASTOPDATE,ASTARTDATE,AWORKORDERITEMID) ");
										iNewSchema = 92;
									}

									if (iNewSchema < 93)
									{
										//nothing
										iNewSchema = 93;
									}

									// Adds the saved message as NOT NULL; the < 95 step right
									// after drops that constraint, so a run starting below 94 ends
									// with a nullable column.
									if (iNewSchema < 94)
									{
										//Saved notification message
										DDL("ALTER TABLE ANOTIFYEVENT ADD ASAVEDMESSAGE VARCHAR(1024) CHARACTER SET UNICODE_FSS NOT NULL COLLATE UNICODE_FSS");
										iNewSchema = 94;
									}

									if (iNewSchema < 95)
									{
										//Allow saved notification message to be null
										DDL("ALTER TABLE ANOTIFYEVENT ALTER ASAVEDMESSAGE DROP NOT NULL");
										iNewSchema = 95;
									}

									// Part requests whose creator is not an existing user are
									// first pointed at one fixed user GUID, then the foreign key
									// is added; in the reverse order the ALTER would fail on those
									// rows. A NULL ACREATOR is not matched by NOT IN, so such rows
									// stay NULL, which the foreign key accepts.
									if (iNewSchema < 96)
									{
										//Part request creator must be an existing user
										DDL("UPDATE AWORKORDERITEMPARTREQUEST J SET J.ACREATOR='{2ECC77FC-69E2-4A7E-B88D-BD0ECAF36AED}' WHERE J.ACREATOR NOT IN (SELECT AID FROM AUSER) ");
										DDL("ALTER TABLE AWORKORDERITEMPARTREQUEST ADD CONSTRAINT FK_WOIPTRQST_CREATOR FOREIGN KEY (ACREATOR) REFERENCES AUSER(AID);");
										iNewSchema = 96;
									}

									if (iNewSchema < 97)
									{
										DDL("ALTER TABLE AWORKORDERITEMLOAN DROP AACTIVE;");
										iNewSchema = 97;
									}

									// Added nullable; the iStart < 98 pass after commit fills it
									// for the notification rows that already existed.
									if (iNewSchema < 98)
									{
										//Client notification identifyllin
										DDL("ALTER TABLE ANOTIFYEVENT ADD ACREATED TIMESTAMP");
										iNewSchema = 98;
									}

									if (iNewSchema < 99)
									{
										//SMTP keepretrying
										DDL(@"ALTER TABLE AGLOBAL ADD ASMTPRETRY D_BOOL DEFAULT 0");
										iNewSchema = 99;
									}

									if (iNewSchema < 100)
									{
										//Form customization tool
										DDL("ALTER TABLE AGLOBAL ADD AFORMCUSTOM D_MEMO");
										iNewSchema = 100;
									}

									// Grants the new Object.WorkorderItemUnit right through the
									// same helper and level as the other rights steps.
									if (iNewSchema < 101)
									{
										//Workorder item units as separate from units used in service
										AddNewUserRightToAllSecurityGroups("Object.WorkorderItemUnit", SecurityLevelTypes.ReadWriteDelete);

										iNewSchema = 101;
									}

									// Equality matches only the exact name Object.Workorder, so
									// the Object.Workorder.Close rows granted by the < 14 step are
									// kept.
									if (iNewSchema < 102)
									{
										//clean up duplicate effort right object
										DDLNoUpper("DELETE FROM AUSERRIGHT WHERE ARIGHT='Object.Workorder'");
										iNewSchema = 102;
									}

									if (iNewSchema < 103)
									{
										//Add signature to workorder service WBI and server
										DDL("ALTER TABLE AWORKORDERSERVICE ADD ASIGNATURE D_MEMO");
										DDL("ALTER TABLE AWORKORDERSERVICE ADD ASIGNED TIMESTAMP");
										iNewSchema = 103;
									}

									// The three signature text columns start empty; the iStart <
									// 104 pass after commit sets the title and header on every
									// AGLOBAL row and leaves the footer untouched.
									if (iNewSchema < 104)
									{
										//Add service WOreports texts
										DDL("ALTER TABLE AGLOBAL ADD ASIGNATURETITLE D_MEMO");
										DDL("ALTER TABLE AGLOBAL ADD ASIGNATUREHEADER D_MEMO");
										DDL("ALTER TABLE AGLOBAL ADD ASIGNATUREFOOTER D_MEMO");

										iNewSchema = 104;
									}

									if (iNewSchema < 105)
									{
										//Nothing
										iNewSchema = 105;
									}

									if (iNewSchema < 106)
									{
										//Reposition of some default toolbar buttons due to grid navigation changes
										DDL("UPDATE AUIEXPLORERBARLAYOUT SET ALAYOUTSIZE=0");
										iNewSchema = 106;
									}

									if (iNewSchema < 107)
									{
										//Nothing
										iNewSchema = 107;
									}

									if (iNewSchema < 108)
									{
										//Last list view settings and main grid
										DDL("ALTER TABLE AUSER ADD AMAINGRIDLASTROWCOUNT INTEGER");
										DDL("ALTER TABLE AUSER ADD ASCHEDULELASTVIEWOPENONLY D_BOOL");
										DDL("ALTER TABLE AUSER ADD ASCHEDULELASTPRINTSETTINGS D_MEMO");
										iNewSchema = 108;
									}

									if (iNewSchema < 109)
									{
										//Schedule user non current day default start time
										DDL(@"ALTER TABLE AGLOBAL ADD ASCHEDUSERNONTODAYSTARTTIME TIMESTAMP");
										iNewSchema = 109;
									}

									// The iStart < 110 pass after commit also writes 1 into every
									// existing AGLOBAL row, so the flag is on whether or not the
									// default reached those rows.
									if (iNewSchema < 110)
									{
										//main grid refresh
										DDL("ALTER TABLE AGLOBAL ADD AMAINGRIDAUTOREFRESH D_BOOL DEFAULT 1");
										iNewSchema = 110;
									}

									if (iNewSchema < 111)
									{
										//nothing
										iNewSchema = 111;
									}

									if (iNewSchema < 112)
									{
										//nothing
										iNewSchema = 112;
									}

									if (iNewSchema < 113)
									{
										//nothing
										iNewSchema = 113;
									}

									// Creates the per-region status notification table with a
									// foreign key into AREGION and no primary key; the iStart <
									// 115 pass after commit copies each region's single status
									// setting into it.
									if (iNewSchema < 114)
									{
										//region wide notification settings
										DDL(@" CREATE TABLE AREGIONNOTIFYSTAT ( 
  AID D_GUID NOT NULL, 
  AREGIONID D_GUID NOT NULL, 
  ACREATED TIMESTAMP, 
  AMODIFIED TIMESTAMP, 
  ACREATOR D_GUID, 
  AMODIFIER D_GUID, 
  AACTIVE D_BOOL DEFAULT 0 NOT NULL, 
  ANOTIFYWOSTATMSG D_MEMO, 
  ANOTIFYWOSTATUSID D_GUID, 
  AWOREPORTID D_GUID
  ); ");
										DDL("ALTER TABLE AREGIONNOTIFYSTAT ADD CONSTRAINT FK_RGN_NTFY_STAT FOREIGN KEY (AREGIONID) REFERENCES AREGION(AID);");
										iNewSchema = 114;
									}

									// Like the < 49 step, this only provides the number that the
									// iStart < 115 test uses to select the region pass.
									if (iNewSchema < 115)
									{
										//region notification items are populated after the schema update
										iNewSchema = 115;
									}

									if (iNewSchema < 116)
									{
										//Regions - notify quote status changes
										DDL("ALTER TABLE AREGION ADD ANOTIFYQUOTESTATUS D_BOOL DEFAULT 0 NOT NULL");
										DDL("ALTER TABLE AREGION ADD ANOTIFYQUOTESTATMSG D_MEMO");
										DDL("ALTER TABLE AREGION ADD ANOTIFYQUOTESTATUSTYPE SMALLINT");
										DDL("ALTER TABLE AREGION ADD ANOTIFYQUOTESTATUSRPT D_GUID");

										iNewSchema = 116;
									}

									if (iNewSchema < 117)
									{
										//nothing
										iNewSchema = 117;
									}

									// Provides the number for the iStart < 118 test, which selects
									// the unit pass after commit.
									if (iNewSchema < 118)
									{
										//unit label caches are recomputed after the schema update
										iNewSchema = 118;
									}

									if (iNewSchema < 119)
									{
										//nothing
										iNewSchema = 119;
									}

									if (iNewSchema < 120)
									{
										DDL("UPDATE AUIEXPLORERBARLAYOUT SET ALAYOUTSIZE=0");
										iNewSchema = 120;
									}

									if (iNewSchema < 121)
									{
										//nothing
										iNewSchema = 121;
									}

									if (iNewSchema < 122)
									{
										//nothing
										iNewSchema = 122;
									}

									if (iNewSchema < 123)
									{
										//nothing
										iNewSchema = 123;
									}

									if (iNewSchema < 124)
									{
										//nothing
										iNewSchema = 124;
									}

									if (iNewSchema < 125)
									{
										//nothing
										iNewSchema = 125;
									}

									if (iNewSchema < 126)
									{
										//nothing
										iNewSchema = 126;
									}

									if (iNewSchema < 127)
									{
										//nothing
										iNewSchema = 127;
									}

									if (iNewSchema < 128)
									{
										//nothing
										iNewSchema = 128;
									}

									// This test uses the starting number, not iNewSchema, and sits
									// after the < 128 step, so it fires for every database that
									// entered below 119 even though the < 119 step itself is
									// empty. Started at 100, one call zeroes the explorer bar
									// sizes at the < 106 step, the < 120 step, here and at the <
									// 133 step, each time to the same zero.
									if (iStart < 119)
									{
										DDL("UPDATE AUIEXPLORERBARLAYOUT SET ALAYOUTSIZE=0");

									}

									if (iNewSchema < 129)
									{
										//nothing
										iNewSchema = 129;
									}

									if (iNewSchema < 130)
									{
										//nothing
										iNewSchema = 130;
									}



									// NOT NULL DEFAULT 0 marks markers as not completed; the
									// iStart < 131 pass after commit then sets 1 on every marker
									// whose stop date has already passed.
									if (iNewSchema < 131)
									{
										//Schedule marker completed flag
										DDL("ALTER TABLE ASCHEDULEMARKER ADD ACOMPLETED D_BOOL DEFAULT 0 NOT NULL");
										iNewSchema = 131;
									}


									if (iNewSchema < 132)
									{
										//nothing
										iNewSchema = 132;
									}


									if (iNewSchema < 133)
									{
										//Added schedule markers list - recustomize grid
										DDL("UPDATE AUIEXPLORERBARLAYOUT SET ALAYOUTSIZE=0");
										iNewSchema = 133;
									}


									// Same NOT NULL default-0 pattern for the work order
									// fresh-price flag; the iStart < 134 pass adds its label.
									if (iNewSchema < 134)
									{
										//Template fresh prices
										DDL("ALTER TABLE AWORKORDER ADD ATEMPLATEFRESHPRICE D_BOOL DEFAULT 0 NOT NULL");
										iNewSchema = 134;
									}

									// Repeats the index rebuild of the < 29 step under the same
									// name, so a database that passed 29 gets the index dropped
									// and recreated once more with the same three columns.
									if (iNewSchema < 135)
									{
										//Integration fix for bad index
										DDL("DROP INDEX IDX_AINTEGRATIONMAP2");
										DDL("CREATE UNIQUE INDEX IDX_AINTEGRATIONMAP2 ON AINTEGRATIONMAP(AROOTOBJECTID,AROOTOBJECTTYPE,AINTEGRATIONID);");
										iNewSchema = 135;
									}

									// Deletes every item of a purchase order with status 6 through
									// a correlated EXISTS; items of orders with other statuses, or
									// of orders that no longer exist, stay.
									if (iNewSchema < 136)
									{
										//Inventory fix to get rid of any bad data left over from bug #3585
										DDL("DELETE FROM APURCHASEORDERITEM POI WHERE EXISTS (SELECT AID FROM APURCHASEORDER PO WHERE PO.AID=POI.APURCHASEORDERID AND PO.ASTATUS=6);");
										// For orders with status 4, sets each item's ordered
										// quantity to its received quantity and closes it. An item
										// ordered 10 with 7 received becomes ordered 7 and closed,
										// and so contributes 7 − 7 = 0 to the on-order figures
										// recomputed below. The \r\n sequences are only line
										// breaks inside the SQL text.
										DDL("MERGE INTO APURCHASEORDERITEM AS POI \r\nUSING APURCHASEORDER AS PO\r\nON PO.AID=POI.APURCHASEORDERID AND PO.ASTATUS=4\r\nWHEN MATCHED THEN\r\nUPDATE SET POI.AQUANTITYORDERED=POI.AQUANTITYRECEIVED, POI.ACLOSED=1;\r\n                                        ");
										// Zeroes on-order for every inventory row before
										// recomputing, so rows with no matching order item end at
										// zero rather than keeping an old figure.
										DDL("update APARTBYWAREHOUSEINVENTORY set AQUANTITYONORDER=0;");
										// Sets on-order to ordered minus received for each
										// inventory row matching an item by warehouse and part; an
										// item ordered 10 with 4 received gives 6.
										DDL("MERGE INTO APARTBYWAREHOUSEINVENTORY AS B \r\nUSING APURCHASEORDERITEM AS A\r\nON A.APARTWAREHOUSEID=B.APARTWAREHOUSEID AND A.APARTID = B.APARTID\r\nWHEN MATCHED THEN\r\nUPDATE SET B.AQUANTITYONORDER=A.AQUANTITYORDERED-A.AQUANTITYRECEIVED\r\n                                        ");
										// Same reset-then-recompute for the committed quantity,
										// now limited to open items that carry a part request ID;
										// an open requested item ordered 5 with 2 received commits
										// 3.
										DDL("update APARTBYWAREHOUSEINVENTORY set AQTYONORDERCOMMITTED = 0;");
										DDL("MERGE INTO APARTBYWAREHOUSEINVENTORY AS B \r\nUSING APURCHASEORDERITEM AS A\r\nON A.APARTWAREHOUSEID=B.APARTWAREHOUSEID AND A.APARTID = B.APARTID AND A.ACLOSED=0 AND A.AWORKORDERITEMPARTREQUESTID IS NOT NULL\r\nWHEN MATCHED THEN\r\nUPDATE SET B.AQTYONORDERCOMMITTED=A.AQUANTITYORDERED-A.AQUANTITYRECEIVED\r\n                                        ");
										iNewSchema = 136;
									}



									break;
								}







							// The SQL Server ladder follows the same thresholds with T-SQL:
							// bracketed names, uniqueidentifier, bit, ntext and image types, ON
							// [PRIMARY] filegroup clauses and DROP COLUMN. Some steps differ in
							// substance, such as the index work at < 36 and the clustered indexes
							// at < 92.
							case DataBaseType.MSSQL:
								{

									if (iNewSchema < 4)
									{
										// The image columns are why TEXTIMAGE_ON appears; it names
										// the filegroup for large-value data, here the same
										// PRIMARY group as the rows.
										DDL(@"CREATE TABLE [dbo].[AINTEGRATION] (
	[AID] [uniqueidentifier] NOT NULL ,
	[ACREATED] [datetime] NULL ,
	[AMODIFIED] [datetime] NULL ,
	[ACREATOR] [uniqueidentifier] NULL ,
	[AMODIFIER] [uniqueidentifier] NULL ,
	[AACTIVE] [bit] NOT NULL ,
	[ANAME] [nvarchar] (255) NOT NULL ,
	[ALASTCONNECT] [datetime] NULL ,
	[AIOBJECT] [image] NULL ,
	[AIOBJECTSIZE] [int] NULL ,
	[AAPPID] [uniqueidentifier] NOT NULL ,
	[AAPPVERSION] [nvarchar] (25)  NOT NULL ,
	[ASYNCCHECKPOINT] [nvarchar] (255)  NULL 
) ON [PRIMARY] TEXTIMAGE_ON [PRIMARY] ");


										// The primary key is left unnamed, so SQL Server generates
										// its name, and is declared NONCLUSTERED, which leaves the
										// table free to take a clustered index later.
										DDL("ALTER TABLE [dbo].[AINTEGRATION] ADD  \t PRIMARY KEY  NONCLUSTERED  \t(  \t\t[AID]  \t)  ON [PRIMARY] ");

										DDL("CREATE  INDEX [IDX_AINTEGRATION1] ON [dbo].[AINTEGRATION]([AAPPID]) ON [PRIMARY]");

										DDL(@"CREATE TABLE [dbo].[AINTEGRATIONMAP] (
	[AID] [uniqueidentifier] NOT NULL ,
	[ACREATED] [datetime] NOT NULL ,
	[AMODIFIED] [datetime] NOT NULL ,
	[ACREATOR] [uniqueidentifier] NOT NULL ,
	[AMODIFIER] [uniqueidentifier] NOT NULL ,
	[AINTEGRATIONID] [uniqueidentifier] NOT NULL ,
	[AROOTOBJECTID] [uniqueidentifier] NOT NULL ,
	[AROOTOBJECTTYPE] [smallint] NOT NULL ,
	[AFOREIGNID] [nvarchar] (255) NOT NULL ,
	[ANAME] [nvarchar] (255) NULL ,
	[AFOREIGNCHECKSUM] [nvarchar] (255) NULL ,
	[AGARRONEXCHECKSUM] [nvarchar] (255) NULL ,
	[AMAPOBJECT] [image] NULL ,
	[AMAPOBJECTSIZE] [int] NULL ,
	[ALASTSYNC] [datetime] NOT NULL 
) ON [PRIMARY] TEXTIMAGE_ON [PRIMARY] ");


										DDL("ALTER TABLE [dbo].[AINTEGRATIONMAP] ADD  \t PRIMARY KEY  NONCLUSTERED  \t(  \t\t[AID]  \t)  ON [PRIMARY] ");

										DDL("CREATE  INDEX [IDX_AINTEGRATIONMAP1] ON [dbo].[AINTEGRATIONMAP]([AINTEGRATIONID]) ON [PRIMARY]");
										// Unique on object ID and type only, as in the Firebird
										// ladder; the < 29 and < 135 steps rebuild it with
										// AINTEGRATIONID added.
										DDL("CREATE  UNIQUE  INDEX [IDX_AINTEGRATIONMAP2] ON [dbo].[AINTEGRATIONMAP]([AROOTOBJECTID], [AROOTOBJECTTYPE]) ON [PRIMARY]");


										DDL("ALTER TABLE [dbo].[AINTEGRATIONMAP] ADD  \tCONSTRAINT [FK_AINTEGRATIONMAP1] FOREIGN KEY  \t(  \t\t[AINTEGRATIONID]  \t) REFERENCES [dbo].[AINTEGRATION] (  \t\t[AID]  \t) ");


										DDL(@"CREATE TABLE [dbo].[AINTEGRATIONLOG] (
	[ACREATED] [datetime] NOT NULL ,
	[ACREATOR] [uniqueidentifier] NOT NULL ,
	[AINTEGRATIONID] [uniqueidentifier] NOT NULL ,
	[AMESSAGE] [nvarchar] (500) NOT NULL 
) ON [PRIMARY] ");

										DDL(" CREATE  INDEX [IDX_AINTEGRATIONLOG1] ON [dbo].[AINTEGRATIONLOG]([AINTEGRATIONID]) ON [PRIMARY]");
										DDL("CREATE  INDEX [IDX_AINTEGRATIONLOG2] ON [dbo].[AINTEGRATIONLOG]([ACREATED]) ON [PRIMARY]");

										iNewSchema = 4;
									}


									if (iNewSchema < 5)
									{
										//change language values per ticket #2230
										DDL("UPDATE aLocalizedText SET aDisplayText= 'FALSE restricts access to part entry and selection of parts used within service workorders. TRUE allows access to all inventory functions.' WHERE aLocalizedText.aLocale='English' AND aLocalizedText.aKey='Global.Label.UseInventory.Description'");
										DDL("UPDATE aLocalizedText SET aDisplayText= 'GarroNex transportable Locale file (*.xml)' WHERE aLocalizedText.aLocale='English' AND aLocalizedText.aKey='Locale.Label.LocaleFile'");

										iNewSchema = 5;
									}

									// Unlike the Firebird table, AVIEWXML is NOT NULL here and
									// AGRIDKEY gets its own index in addition to the AUSERID
									// index.
									if (iNewSchema < 6)
									{
										//track last viewed list settings
										DDL(@"CREATE TABLE [dbo].[aUIUserGridLastView] (
	[AUSERID] [uniqueidentifier] NOT NULL ,
	[AGRIDKEY] [nvarchar] (255) NULL ,
	[AVIEWXML] [ntext] NOT NULL ,
    [AFILTERID] [uniqueidentifier] NULL 
) ON [PRIMARY] TEXTIMAGE_ON [PRIMARY] ");


										DDL("CREATE  INDEX [IDX_aUIUserGridLastView1] ON [dbo].[aUIUserGridLastView]([AUSERID]) ON [PRIMARY]");
										DDL("CREATE  INDEX [IDX_aUIUserGridLastView2] ON [dbo].[aUIUserGridLastView]([AGRIDKEY]) ON [PRIMARY]");


										DDL("ALTER TABLE [dbo].[aUIUserGridLastView] ADD  \tCONSTRAINT [FK_aUIUserGridLastView1] FOREIGN KEY  \t(  \t\t[AUSERID]  \t) REFERENCES [dbo].[AUSER] (  \t\t[AID]  \t) ");


										iNewSchema = 6;
									}


									if (iNewSchema < 7)
									{
										//Add grid filter option to application
										DDL(@"CREATE TABLE [dbo].[aGridFilter] (
	[AID] [uniqueidentifier] NOT NULL ,
	[ACREATED] [datetime] NULL ,
	[AMODIFIED] [datetime] NULL ,
	[ACREATOR] [uniqueidentifier] NULL ,
	[AMODIFIER] [uniqueidentifier] NULL ,
	[AGRIDKEY] [nvarchar] (255) NULL ,
	[ANAME] [nvarchar] (255) NULL ,
	[AFILTERXML] [ntext] NOT NULL ,
    [AONLYUSERID] [uniqueidentifier] NULL,
     [AONLYSECURITYGROUPID] [uniqueidentifier] NULL,

) ON [PRIMARY] TEXTIMAGE_ON [PRIMARY] ");

										DDL("ALTER TABLE [dbo].[aGridFilter] ADD  \tCONSTRAINT [FK_aGridFilter1] FOREIGN KEY  \t(  \t\t[AONLYUSERID]  \t) REFERENCES [dbo].[AUSER] ( \t\t[AID]  \t) ");
										DDL("ALTER TABLE [dbo].[aGridFilter] ADD  \tCONSTRAINT [FK_aGridFilter2] FOREIGN KEY  \t(  \t\t[AONLYSECURITYGROUPID]  \t) REFERENCES [dbo].[ASECURITYGROUP] ( \t\t[AID]  \t) ");

										AddNewUserRightToAllSecurityGroups("Object.GridFilter", SecurityLevelTypes.ReadWriteDelete);

										iNewSchema = 7;
									}


									if (iNewSchema < 8)
									{
										//Nothing
										iNewSchema = 8;
									}

									if (iNewSchema < 9)
									{
										//Nothing
										iNewSchema = 9;
									}

									if (iNewSchema < 10)
									{
										DDLNoUpper("UPDATE ALOCALIZEDTEXT SET aDisplayText='Model name, serial number' WHERE ALOCALE='English' AND AKEY='UnitNameDisplayFormats.Label.ModelSerial'");
										DDLNoUpper("UPDATE ALOCALIZEDTEXT SET aDisplayText='Serial number, model name' WHERE ALOCALE='English' AND AKEY='UnitNameDisplayFormats.Label.SerialModel'");
										DDLNoUpper("UPDATE ALOCALIZEDTEXT SET aDisplayText='Serial number, model name, vendor' WHERE ALOCALE='English' AND AKEY='UnitNameDisplayFormats.Label.SerialModelVendor'");
										DDLNoUpper("UPDATE ALOCALIZEDTEXT SET aDisplayText='Vendor, model name, serial number' WHERE ALOCALE='English' AND AKEY='UnitNameDisplayFormats.Label.VendorModelSerial'");
										iNewSchema = 10;
									}

									if (iNewSchema < 11)
									{
										//populate the cost with current part cost
										DDL(@"UPDATE aworkorderitempart set acost=(select acost from apart where apart.aid=aworkorderitempart.apartid)");
										iNewSchema = 11;
									}

									// A single UPDATE ... FROM with an inner join takes the place
									// of the Firebird read-then-update loop; the same serials,
									// still available and tied to a negative adjustment item, get
									// AAVAILABLE = 0.
									if (iNewSchema < 12)
									{
										//Fix for error where unaccounted for scenario was possible when receiving to inventory
										//Unsure of GarroNex's behavior if a serialized item didn't have one but was showing in "serials in inventory"
										//and they did an inventory adjustment or part usage, this query refires aAvailable off for such serials
										//that meet that criteria
										DDL(@"UPDATE APARTSERIAL SET AAVAILABLE=0 FROM APARTINVENTORYADJUSTMENTITEM INNER JOIN APARTSERIAL ON (APARTINVENTORYADJUSTMENTITEM.AID = APARTSERIAL.AADJUSTMENTID) WHERE APARTINVENTORYADJUSTMENTITEM.AQUANTITYADJUSTMENT<0 AND APARTSERIAL.AAVAILABLE=1 ");

										iNewSchema = 12;
									}

									// As in the Firebird ladder there is no < 13 step, so a stored
									// 12 or 13 both run this grant.
									if (iNewSchema < 14)
									{
										AddNewUserRightToAllSecurityGroups("Object.Workorder.Close", SecurityLevelTypes.ReadWriteDelete);

										iNewSchema = 14;
									}


									if (iNewSchema < 16)
									{
										//Fix for blank serial numbers
										DDL("DELETE FROM APARTSERIAL WHERE ASERIALNUMBER=' ' ");
										iNewSchema = 16;
									}


									if (iNewSchema < 17)
									{
										//need to reset this one again - dang it
										DDLNoUpper("UPDATE AUIUSERFORMSETTING SET ATOOLBARMANAGERLAYOUTSIZE=0 WHERE AFORMNAME='UnitMeterReading' ");
										iNewSchema = 17;
									}



									// Same removals as the Firebird step, written with DROP COLUMN
									// as T-SQL requires; the constraint drop again has to come
									// before dropping the parent table.
									if (iNewSchema < 18)
									{
										//ditch client service request system

										//custom fields
										DDL("ALTER TABLE aworkorder DROP COLUMN ACUSTOM1");
										DDL("ALTER TABLE aworkorder DROP COLUMN ACUSTOM2");
										DDL("ALTER TABLE aworkorder DROP COLUMN ACUSTOM3");
										DDL("ALTER TABLE aworkorder DROP COLUMN ACUSTOM4");
										DDL("ALTER TABLE aworkorder DROP COLUMN ACUSTOM5");
										DDL("ALTER TABLE aworkorder DROP COLUMN ACUSTOM6");
										DDL("ALTER TABLE aworkorder DROP COLUMN ACUSTOM7");
										DDL("ALTER TABLE aworkorder DROP COLUMN ACUSTOM8");
										DDL("ALTER TABLE aworkorder DROP COLUMN ACUSTOM9");
										DDL("ALTER TABLE aworkorder DROP COLUMN ACUSTOM0");



										//delete the client request tables

										DDL("DROP TABLE ACLIENTREQUESTPART");
										DDL("DROP TABLE ACLIENTREQUESTTECH");
										DDL("DROP TABLE ACLIENTSERVICEREQUESTITEM");
										DDL("ALTER TABLE AWORKORDERSERVICE DROP CONSTRAINT FK_AWORKORDERSERVICE_ACLIENTSER");
										DDL("DROP TABLE ACLIENTSERVICEREQUEST");



										iNewSchema = 18;
									}

									if (iNewSchema < 19)
									{
										//add the client service request table back in
										DDL(@"CREATE TABLE [dbo].[ACLIENTSERVICEREQUEST] (
	[AID] [uniqueidentifier] NOT NULL ,
	[ACREATED] [datetime] NULL ,
	[AMODIFIED] [datetime] NULL ,
	[ACREATOR] [uniqueidentifier] NULL ,
	[AMODIFIER] [uniqueidentifier] NULL ,
	[ACLIENTID] [uniqueidentifier] NOT NULL,
	[ATITLE] [nvarchar] (255) NOT NULL ,
	[ADETAILS] [ntext] NULL ,
	[AUNITID] [uniqueidentifier] NULL,
	[AWORKORDERITEMID] [uniqueidentifier] NULL,
	[ASTATUS] [smallint] NOT NULL ,
	[APRIORITY] [smallint] NOT NULL ,
	[ACLIENTREF] [nvarchar] (255) NULL 
) ON [PRIMARY] TEXTIMAGE_ON [PRIMARY] ");
										DDL("ALTER TABLE [dbo].[ACLIENTSERVICEREQUEST] ADD  \t PRIMARY KEY  NONCLUSTERED  \t(  \t\t[AID]  \t)  ON [PRIMARY] ");

										DDL("ALTER TABLE [dbo].[ACLIENTSERVICEREQUEST] ADD  \tCONSTRAINT [FK_ACLIENTID] FOREIGN KEY  \t(  \t\t[ACLIENTID]  \t) REFERENCES [dbo].[ACLIENT] (  \t\t[AID]  \t) ");
										DDL("ALTER TABLE [dbo].[ACLIENTSERVICEREQUEST] ADD  \tCONSTRAINT [FK_AUNITID] FOREIGN KEY  \t(  \t\t[AUNITID]  \t) REFERENCES [dbo].[AUNIT] (  \t\t[AID]  \t) ");
										DDL("ALTER TABLE [dbo].[ACLIENTSERVICEREQUEST] ADD  \tCONSTRAINT [FK_AWOITEMID] FOREIGN KEY  \t(  \t\t[AWORKORDERITEMID]  \t) REFERENCES [dbo].[AWORKORDERITEM] (  \t\t[AID]  \t) ");


										iNewSchema = 19;
									}

									if (iNewSchema < 20)
									{
										//nothing
										iNewSchema = 20;
									}

									if (iNewSchema < 21)
									{
										DDL("UPDATE AUIEXPLORERBARLAYOUT SET ALAYOUTSIZE=0");
										iNewSchema = 21;
									}


									if (iNewSchema < 22)
									{
										//nothing				
										iNewSchema = 22;
									}

									if (iNewSchema < 23)
									{
										DDLNoUpper("UPDATE AUIUSERFORMSETTING SET ATOOLBARMANAGERLAYOUTSIZE=0 WHERE AFORMNAME='MemoReader'");
										iNewSchema = 23;
									}

									if (iNewSchema < 24)
									{
										DDLNoUpper("UPDATE AUIUSERFORMSETTING SET ATOOLBARMANAGERLAYOUTSIZE=0 WHERE AFORMNAME='PartInfo'");
										iNewSchema = 24;
									}

									if (iNewSchema < 25)
									{
										//nothing
										iNewSchema = 25;
									}

									if (iNewSchema < 26)
									{
										DDLNoUpper("UPDATE AUIUSERFORMSETTING SET ATOOLBARMANAGERLAYOUTSIZE=0 WHERE AFORMNAME='ServiceBank'");
										DDLNoUpper("UPDATE AUIUSERFORMSETTING SET ATOOLBARMANAGERLAYOUTSIZE=0 WHERE AFORMNAME='UnitMeterReading' ");
										DDLNoUpper("UPDATE AUIUSERFORMSETTING SET ATOOLBARMANAGERLAYOUTSIZE=0 WHERE AFORMNAME='MemoReader'");
										DDLNoUpper("UPDATE AUIUSERFORMSETTING SET ATOOLBARMANAGERLAYOUTSIZE=0 WHERE AFORMNAME='PartInfo'");
										iNewSchema = 26;
									}

									if (iNewSchema < 27)
									{
										//nothing
										iNewSchema = 27;
									}

									if (iNewSchema < 28)
									{
										//nothing
										iNewSchema = 28;
									}

									// T-SQL names the index through its owning table in DROP
									// INDEX; the rebuilt index adds AINTEGRATIONID so each
									// integration can map an object once.
									if (iNewSchema < 29)
									{
										//new integration tracking system
										//schema changes
										DDL("DROP INDEX [dbo].[AINTEGRATIONMAP].[IDX_AINTEGRATIONMAP2]");
										DDL("CREATE  UNIQUE  INDEX [IDX_AINTEGRATIONMAP2] ON [dbo].[AINTEGRATIONMAP]([AROOTOBJECTID], [AROOTOBJECTTYPE] ,[AINTEGRATIONID]) ON [PRIMARY]");

										iNewSchema = 29;
									}


									if (iNewSchema < 30)
									{
										//nothing
										iNewSchema = 30;
									}

									// SQL Server allows precision 19, so these are DECIMAL(19,5).
									// Because each column is NOT NULL with a default, SQL Server
									// fills existing rows with that default when the column is
									// added: rates 0, quantity 1, rate 0.
									if (iNewSchema < 31)
									{
										//Added four new fields for loaner rates
										//and one for loaner item quantity.
										DDL("ALTER TABLE ALOANITEM ADD ARATEHOUR DECIMAL(19,5) DEFAULT 0 NOT NULL");
										DDL("ALTER TABLE ALOANITEM ADD ARATEHALFDAY DECIMAL(19,5) DEFAULT 0 NOT NULL");
										DDL("ALTER TABLE ALOANITEM ADD ARATEDAY DECIMAL(19,5) DEFAULT 0 NOT NULL");
										DDL("ALTER TABLE ALOANITEM ADD ARATEWEEK DECIMAL(19,5) DEFAULT 0 NOT NULL");
										DDL("ALTER TABLE ALOANITEM ADD ARATEMONTH DECIMAL(19,5) DEFAULT 0 NOT NULL");
										DDL("ALTER TABLE ALOANITEM ADD ARATEYEAR DECIMAL(19,5) DEFAULT 0 NOT NULL");
										DDL("ALTER TABLE AWORKORDERITEMLOAN ADD AQUANTITY DECIMAL(19,5) DEFAULT 1 NOT NULL");
										DDL("ALTER TABLE AWORKORDERITEMLOAN ADD ARATE SMALLINT DEFAULT 0 NOT NULL");

										iNewSchema = 31;
									}

									if (iNewSchema < 32)
									{
										//Nothing
										iNewSchema = 32;
									}

									if (iNewSchema < 33)
									{
										//Nothing
										iNewSchema = 33;
									}

									if (iNewSchema < 34)
									{
										//Nothing
										iNewSchema = 34;
									}


									if (iNewSchema < 35)
									{
										//Nothing
										iNewSchema = 35;
									}

									// Each CREATE INDEX runs only when sys.indexes has no index of
									// that name on that table, so the step succeeds even where
									// some of these indexes already exist, such as
									// IDX_AINTEGRATION1 created by the < 4 step. The Firebird
									// ladder has no work at this threshold.
									if (iNewSchema < 36)
									{
										//Database optimization indexing
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[AADDRESS]') AND name = N'AADDRESS_IDX1') CREATE INDEX AADDRESS_IDX1 ON AADDRESS ( AROOTOBJECTID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[AASSIGNEDDOC]') AND name = N'AASSIGNEDDOC_IDX1') CREATE INDEX AASSIGNEDDOC_IDX1 ON AASSIGNEDDOC ( AROOTOBJECTID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[ACLIENTNOTE]') AND name = N'ACLIENTNOTE_IDX1') CREATE INDEX ACLIENTNOTE_IDX1 ON ACLIENTNOTE ( ACLIENTID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[ACONTACT]') AND name = N'ACONTACT_IDX1') CREATE INDEX ACONTACT_IDX1 ON ACONTACT ( AROOTOBJECTID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[ACONTACTPHONE]') AND name = N'ACONTACTPHONE_IDX1') CREATE INDEX ACONTACTPHONE_IDX1 ON ACONTACTPHONE ( ACONTACTID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[ACONTRACTRATE]') AND name = N'ACONTRACTRATE_IDX1') CREATE INDEX ACONTRACTRATE_IDX1 ON ACONTRACTRATE ( ACONTRACTID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[AINTEGRATION]') AND name = N'IDX_AINTEGRATION1') CREATE INDEX IDX_AINTEGRATION1 ON AINTEGRATION ( AAPPID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[AINTEGRATIONLOG]') AND name = N'IDX_AINTEGRATIONLOG1') CREATE INDEX IDX_AINTEGRATIONLOG1 ON AINTEGRATIONLOG ( AINTEGRATIONID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[AINTEGRATIONLOG]') AND name = N'IDX_AINTEGRATIONLOG2') CREATE INDEX IDX_AINTEGRATIONLOG2 ON AINTEGRATIONLOG ( ACREATED ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[AINTEGRATIONMAP]') AND name = N'IDX_AINTEGRATIONMAP1') CREATE INDEX IDX_AINTEGRATIONMAP1 ON AINTEGRATIONMAP ( AINTEGRATIONID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[AMEMO]') AND name = N'AMAIL_IDX1') CREATE INDEX AMAIL_IDX1 ON AMEMO ( ATOID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[AOBJECTCUSTOMFIELD]') AND name = N'AOBJECTCUSTOMFIELD_IDX1') CREATE INDEX AOBJECTCUSTOMFIELD_IDX1 ON AOBJECTCUSTOMFIELD ( AOBJECTNAME ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[APART]') AND name = N'APART_IDX1') CREATE INDEX APART_IDX1 ON APART ( APARTASSEMBLYID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[APARTINVENTORYADJUSTMENTITEM]') AND name = N'APARTINVENTORYADJUSTMENTIT_IDX1') CREATE INDEX APARTINVENTORYADJUSTMENTIT_IDX1 ON APARTINVENTORYADJUSTMENTITEM ( APARTINVENTORYADJUSTMENTID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[APARTSERIAL]') AND name = N'APARTSERIAL_IDX1') CREATE INDEX APARTSERIAL_IDX1 ON APARTSERIAL ( APARTID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[APARTSERIAL]') AND name = N'APARTSERIAL_IDX2') CREATE INDEX APARTSERIAL_IDX2 ON APARTSERIAL ( APARTWAREHOUSEID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[APARTSERIAL]') AND name = N'APARTSERIAL_IDX3') CREATE INDEX APARTSERIAL_IDX3 ON APARTSERIAL ( APURCHASEORDERRECEIPTITEMID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[APURCHASEORDER]') AND name = N'APURCHASEORDER_IDX1') CREATE INDEX APURCHASEORDER_IDX1 ON APURCHASEORDER ( AVENDORID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[APURCHASEORDERITEM]') AND name = N'APURCHASEORDERITEM_IDX1') CREATE INDEX APURCHASEORDERITEM_IDX1 ON APURCHASEORDERITEM ( APURCHASEORDERID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[APURCHASEORDERRECEIPT]') AND name = N'APURCHASEORDERRECEIPT_IDX1') CREATE INDEX APURCHASEORDERRECEIPT_IDX1 ON APURCHASEORDERRECEIPT ( AVENDORID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[APURCHASEORDERRECEIPTITEM]') AND name = N'APURCHASEORDERRECEIPTITEM_IDX1') CREATE INDEX APURCHASEORDERRECEIPTITEM_IDX1 ON APURCHASEORDERRECEIPTITEM ( APURCHASEORDERITEMID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[ARATE]') AND name = N'ARATE_IDX1') CREATE INDEX ARATE_IDX1 ON ARATE ( ACONTRACTRATE ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[ASCHEDULEMARKER]') AND name = N'IDX_ASCHEDULEMARKER') CREATE INDEX IDX_ASCHEDULEMARKER ON ASCHEDULEMARKER ( ASTARTDATE ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[ASEARCHKEY]') AND name = N'IDX_ASEARCHKEY') CREATE INDEX IDX_ASEARCHKEY ON ASEARCHKEY ( AWORDID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[ASEARCHKEY]') AND name = N'IDX_ASEARCHKEY1') CREATE INDEX IDX_ASEARCHKEY1 ON ASEARCHKEY ( ASOURCEOBJECTID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[ASEARCHKEY]') AND name = N'IDX_ASEARCHKEY2') CREATE INDEX IDX_ASEARCHKEY2 ON ASEARCHKEY ( ASOURCEOBJECTTYPE ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[ASERVICEBANK]') AND name = N'IDX_ASERVICEBANK') CREATE INDEX IDX_ASERVICEBANK ON ASERVICEBANK ( ACREATED ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[ASERVICEBANK]') AND name = N'IDX_ASERVICEBANK1') CREATE INDEX IDX_ASERVICEBANK1 ON ASERVICEBANK ( AAPPLIESTOROOTOBJECTID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[ATASKGROUPTASK]') AND name = N'ATASKGROUPTASK_IDX1') CREATE INDEX ATASKGROUPTASK_IDX1 ON ATASKGROUPTASK ( ATASKGROUPID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[AUIEXPLORERBARLAYOUT]') AND name = N'IDX_AUIEXPLORERBARLAYOUT') CREATE INDEX IDX_AUIEXPLORERBARLAYOUT ON AUIEXPLORERBARLAYOUT ( AUSERID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[AUIGRIDLAYOUT]') AND name = N'AUIGRIDLAYOUT_IDX1') CREATE INDEX AUIGRIDLAYOUT_IDX1 ON AUIGRIDLAYOUT ( AUSERID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[AUIUSERFORMSETTING]') AND name = N'IDX_AUIUSERFORMSETTING') CREATE INDEX IDX_AUIUSERFORMSETTING ON AUIUSERFORMSETTING ( AFORMNAME ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[AUIUSERGRIDLASTVIEW]') AND name = N'IDX_AUIUSERGRIDLASTVIEW1') CREATE INDEX IDX_AUIUSERGRIDLASTVIEW1 ON AUIUSERGRIDLASTVIEW ( AUSERID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[AUSERRIGHT]') AND name = N'AUSERRIGHT_IDX1') CREATE INDEX AUSERRIGHT_IDX1 ON AUSERRIGHT ( ASECURITYGROUPID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[AVENDOR]') AND name = N'IDX_AVENDOR') CREATE INDEX IDX_AVENDOR ON AVENDOR ( AVENDORTYPE ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[AWORKORDER]') AND name = N'IDX_AWORKORDER') CREATE INDEX IDX_AWORKORDER ON AWORKORDER ( AWORKORDERTYPE ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[AWORKORDERITEM]') AND name = N'AWORKORDERITEM_IDX1') CREATE INDEX AWORKORDERITEM_IDX1 ON AWORKORDERITEM ( AWORKORDERID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[AWORKORDERITEMLABOR]') AND name = N'AWORKORDERITEMLABOR_IDX1') CREATE INDEX AWORKORDERITEMLABOR_IDX1 ON AWORKORDERITEMLABOR ( AWORKORDERITEMID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[AWORKORDERITEMMISCEXPENSE]') AND name = N'AWORKORDERITEMMISCEXPENSE_IDX1') CREATE INDEX AWORKORDERITEMMISCEXPENSE_IDX1 ON AWORKORDERITEMMISCEXPENSE ( AWORKORDERITEMID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[AWORKORDERITEMOUTSIDESERVICE]') AND name = N'AWORKORDERITEMOUTSIDESERVI_IDX1') CREATE INDEX AWORKORDERITEMOUTSIDESERVI_IDX1 ON AWORKORDERITEMOUTSIDESERVICE ( AWORKORDERITEMID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[AWORKORDERITEMPART]') AND name = N'AWORKORDERITEMPART_IDX1') CREATE INDEX AWORKORDERITEMPART_IDX1 ON AWORKORDERITEMPART ( AWORKORDERITEMID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[AWORKORDERITEMPARTREQUEST]') AND name = N'AWORKORDERITEMPARTREQUEST_IDX1') CREATE INDEX AWORKORDERITEMPARTREQUEST_IDX1 ON AWORKORDERITEMPARTREQUEST ( AWORKORDERITEMID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[AWORKORDERITEMSCHEDULEDUSER]') AND name = N'AWORKORDERITEMSCHEDULEDUSE_IDX1') CREATE INDEX AWORKORDERITEMSCHEDULEDUSE_IDX1 ON AWORKORDERITEMSCHEDULEDUSER ( AWORKORDERITEMID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[AWORKORDERITEMSCHEDULEDUSER]') AND name = N'IDX_AWORKORDERITEMSCHEDULEDUSER') CREATE INDEX IDX_AWORKORDERITEMSCHEDULEDUSER ON AWORKORDERITEMSCHEDULEDUSER ( ASTARTDATE ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[AWORKORDERITEMTASK]') AND name = N'AWORKORDERITEMTASK_IDX1') CREATE INDEX AWORKORDERITEMTASK_IDX1 ON AWORKORDERITEMTASK ( AWORKORDERITEMID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[AWORKORDERITEMTRAVEL]') AND name = N'AWORKORDERITEMTRAVEL_IDX1') CREATE INDEX AWORKORDERITEMTRAVEL_IDX1 ON AWORKORDERITEMTRAVEL ( AWORKORDERITEMID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[AWORKORDERPREVENTIVEMAINTENANCE]') AND name = N'AWORKORDERPREVENTIVEMAINTE_IDX1') CREATE INDEX AWORKORDERPREVENTIVEMAINTE_IDX1 ON AWORKORDERPREVENTIVEMAINTENANCE ( AWORKORDERID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[AWORKORDERQUOTE]') AND name = N'AWORKORDERQUOTE_IDX1') CREATE INDEX AWORKORDERQUOTE_IDX1 ON AWORKORDERQUOTE ( AWORKORDERID ) ");
										DDL("IF NOT EXISTS (SELECT * FROM sys.indexes WHERE object_id = OBJECT_ID(N'[dbo].[AWORKORDERSERVICE]') AND name = N'AWORKORDERSERVICE_IDX1') CREATE INDEX AWORKORDERSERVICE_IDX1 ON AWORKORDERSERVICE ( AWORKORDERID ) ");

										iNewSchema = 36;
									}


									if (iNewSchema < 37)
									{
										//Nothing
										iNewSchema = 37;
									}


									if (iNewSchema < 38)
									{
										//Nothing
										iNewSchema = 38;
									}


									if (iNewSchema < 39)
									{
										//Nothing
										iNewSchema = 39;
									}

									if (iNewSchema < 40)
									{
										//clean the inventory
										DDL("DELETE FROM APARTBYWAREHOUSEINVENTORY WHERE  AQUANTITYONHAND=0 AND AQUANTITYONORDER=0 AND AMINSTOCKLEVEL=0 AND AQTYONORDERCOMMITTED=0 ");
										DDL("ALTER TABLE APARTBYWAREHOUSEINVENTORY DROP COLUMN AACTIVE");
										iNewSchema = 40;
									}


									if (iNewSchema < 41)
									{
										//Nothing
										iNewSchema = 41;
									}




									// Here all five columns are NOT NULL, while the Firebird table
									// leaves all but AID and AOBJECTTYPE nullable.
									if (iNewSchema < 42)
									{
										//MRU table
										DDL(@"CREATE TABLE [dbo].[AUSERMRU] (
	[AID] [uniqueidentifier] NOT NULL ,
	[ACREATED] [datetime] NOT NULL ,
	[AUSERID] [uniqueidentifier] NOT NULL ,
	[AOBJECTID] [uniqueidentifier] NOT NULL ,
	[AOBJECTTYPE] [smallint] NOT NULL
) ON [PRIMARY] ");
										iNewSchema = 42;
									}


									if (iNewSchema < 43)
									{
										//Nothing
										iNewSchema = 43;
									}


									// The default is created as a named constraint,
									// DF_AUSER_ALASTSCHEDGROUPID; the < 57 step relies on that
									// name to drop it. Being NOT NULL with a default, the column
									// is filled with the GUID on every existing user.
									if (iNewSchema < 44)
									{
										//Add schedule user group field
										DDL("ALTER TABLE dbo.AUSER ADD ALASTSCHEDGROUPID uniqueidentifier NOT NULL CONSTRAINT DF_AUSER_ALASTSCHEDGROUPID DEFAULT '{A51ECBE7-792F-45bc-A88D-B16E7E6B1CDD}'");
										iNewSchema = 44;
									}

									if (iNewSchema < 45)
									{
										DDL("ALTER TABLE dbo.AWORKORDER DROP COLUMN ATEMPLATE");
										DDL("ALTER TABLE dbo.AWORKORDER DROP COLUMN ATEMPLATEID");
										//Convert the workorder template description to be an actual binder template
										//Description will now only be used for selector

										DDL("ALTER TABLE dbo.AWORKORDER ADD [ATEMPLATEDESCRIPTION] [nvarchar] (255) NULL");
										iNewSchema = 45;
									}

									if (iNewSchema < 46)
									{
										//Uploaded template column
										//Workorder guid
										//Clean up template values as they are no longer in a required form
										//To implement a new template system
										DDL("ALTER TABLE dbo.AUSER DROP COLUMN AWORKORDERTEMPLATE");
										DDL("ALTER TABLE dbo.AUSER DROP COLUMN AQUOTETEMPLATE");
										DDL("ALTER TABLE dbo.AUSER DROP COLUMN APURCHASEORDERTEMPLATE");
										DDL("ALTER TABLE dbo.AUSER ADD ADEFAULTSERVICETEMPLATEID uniqueidentifier NULL");
										DDL("ALTER TABLE AUSER ADD CONSTRAINT FK_USERTEMPLATE FOREIGN KEY ( ADEFAULTSERVICETEMPLATEID ) REFERENCES AWORKORDER ( AID )");

										DDL("ALTER TABLE dbo.ACLIENT DROP COLUMN ASERVICETEMPLATEID");
										DDL("ALTER TABLE dbo.ACLIENT ADD ADEFAULTSERVICETEMPLATEID uniqueidentifier NULL");
										DDL("ALTER TABLE ACLIENT ADD CONSTRAINT FK_CLIENTTEMPLATE FOREIGN KEY ( ADEFAULTSERVICETEMPLATEID ) REFERENCES AWORKORDER ( AID )");

										DDL("ALTER TABLE dbo.AGLOBAL DROP COLUMN AWORKORDERTEMPLATE");
										DDL("ALTER TABLE dbo.AGLOBAL DROP COLUMN AQUOTETEMPLATE");
										DDL("ALTER TABLE dbo.AGLOBAL DROP COLUMN APURCHASEORDERTEMPLATE");
										DDL("ALTER TABLE dbo.AGLOBAL ADD ADEFAULTSERVICETEMPLATEID uniqueidentifier NULL");
										DDL("ALTER TABLE AGLOBAL ADD CONSTRAINT FK_GLOBALTEMPLATE FOREIGN KEY ( ADEFAULTSERVICETEMPLATEID ) REFERENCES AWORKORDER ( AID )");


										DDL("ALTER TABLE dbo.AREGION DROP COLUMN AWORKORDERTEMPLATE");
										DDL("ALTER TABLE dbo.AREGION DROP COLUMN AQUOTETEMPLATE");
										DDL("ALTER TABLE dbo.AREGION DROP COLUMN APURCHASEORDERTEMPLATE");

										iNewSchema = 46;
									}


									if (iNewSchema < 47)
									{
										//Nothing
										iNewSchema = 47;
									}


									if (iNewSchema < 48)
									{
										//Add contact fields
										DDL("ALTER TABLE ACLIENT ADD ACONTACTNOTES ntext");
										DDL("ALTER TABLE ACLIENT ADD ACONTACT nvarchar(500) NULL");
										DDL("ALTER TABLE ACLIENT ADD APHONE1 nvarchar(255) NULL");
										DDL("ALTER TABLE ACLIENT ADD APHONE2 nvarchar(255) NULL");
										DDL("ALTER TABLE ACLIENT ADD APHONE3 nvarchar(255) NULL");
										DDL("ALTER TABLE ACLIENT ADD APHONE4 nvarchar(255) NULL");
										DDL("ALTER TABLE ACLIENT ADD APHONE5 nvarchar(255) NULL");
										DDL("ALTER TABLE ACLIENT ADD AEMAIL nvarchar(255) NULL");

										DDL("ALTER TABLE AVENDOR ADD ACONTACTNOTES ntext");
										DDL("ALTER TABLE AVENDOR ADD ACONTACT nvarchar(500) NULL");
										DDL("ALTER TABLE AVENDOR ADD APHONE1 nvarchar(255) NULL");
										DDL("ALTER TABLE AVENDOR ADD APHONE2 nvarchar(255) NULL");
										DDL("ALTER TABLE AVENDOR ADD APHONE3 nvarchar(255) NULL");
										DDL("ALTER TABLE AVENDOR ADD APHONE4 nvarchar(255) NULL");
										DDL("ALTER TABLE AVENDOR ADD APHONE5 nvarchar(255) NULL");
										DDL("ALTER TABLE AVENDOR ADD AEMAIL nvarchar(255) NULL");

										DDL("ALTER TABLE AHEADOFFICE ADD ACONTACTNOTES ntext");
										DDL("ALTER TABLE AHEADOFFICE ADD ACONTACT nvarchar(500) NULL");
										DDL("ALTER TABLE AHEADOFFICE ADD APHONE1 nvarchar(255) NULL");
										DDL("ALTER TABLE AHEADOFFICE ADD APHONE2 nvarchar(255) NULL");
										DDL("ALTER TABLE AHEADOFFICE ADD APHONE3 nvarchar(255) NULL");
										DDL("ALTER TABLE AHEADOFFICE ADD APHONE4 nvarchar(255) NULL");
										DDL("ALTER TABLE AHEADOFFICE ADD APHONE5 nvarchar(255) NULL");
										DDL("ALTER TABLE AHEADOFFICE ADD AEMAIL nvarchar(255) NULL");

										iNewSchema = 48;
									}

									if (iNewSchema < 49)
									{
										//contacts are converted after the schema update
										iNewSchema = 49;
									}


									if (iNewSchema < 50)
									{
										DDL("ALTER TABLE ASCHEDULEMARKER ADD AFOLLOWID uniqueidentifier");
										DDL("ALTER TABLE ASCHEDULEMARKER ADD AFOLLOWTYPE smallint");
										DDL("CREATE  INDEX [IDX_FOLLOWID] ON [dbo].[ASCHEDULEMARKER]([AFOLLOWID]) ON [PRIMARY]");
										DDLNoUpper("UPDATE AUIUSERFORMSETTING SET ATOOLBARMANAGERLAYOUTSIZE=0 WHERE AFORMNAME='ClientInfo'");

										iNewSchema = 50;
									}

									if (iNewSchema < 51)
									{
										DDLNoUpper("UPDATE AUIUSERFORMSETTING SET ATOOLBARMANAGERLAYOUTSIZE=0 WHERE AFORMNAME='WorkorderInfo'");
										DDLNoUpper("UPDATE AUIUSERFORMSETTING SET ATOOLBARMANAGERLAYOUTSIZE=0 WHERE AFORMNAME='HeadOfficeInfo'");
										DDLNoUpper("UPDATE AUIUSERFORMSETTING SET ATOOLBARMANAGERLAYOUTSIZE=0 WHERE AFORMNAME='UnitInfo'");
										DDLNoUpper("UPDATE AUIUSERFORMSETTING SET ATOOLBARMANAGERLAYOUTSIZE=0 WHERE AFORMNAME='VendorInfo'");
										DDLNoUpper("UPDATE AUIUSERFORMSETTING SET ATOOLBARMANAGERLAYOUTSIZE=0 WHERE AFORMNAME='ContractInfo'");
										iNewSchema = 51;
									}

									if (iNewSchema < 52)
									{
										//Nothing
										iNewSchema = 52;
									}

									if (iNewSchema < 53)
									{
										//Nothing
										iNewSchema = 53;
									}

									if (iNewSchema < 54)
									{
										//remove meaningless rights
										DDLNoUpper("DELETE FROM AUSERRIGHT WHERE ARIGHT='Object.ClientRequestPart'");
										DDLNoUpper("DELETE FROM AUSERRIGHT WHERE ARIGHT='Object.ClientRequestTech'");
										DDLNoUpper("DELETE FROM AUSERRIGHT WHERE ARIGHT='Object.ClientServiceRequestItem'");
										DDLNoUpper("DELETE FROM AUSERRIGHT WHERE ARIGHT='Object.ContractPart'");
										iNewSchema = 54;
									}

									if (iNewSchema < 55)
									{
										//remove meaningless rights
										DDLNoUpper("DELETE FROM AUSERRIGHT WHERE ARIGHT='Object.UserRight'");
										iNewSchema = 55;
									}

									if (iNewSchema < 56)
									{
										//Nothing
										iNewSchema = 56;
									}

									// SQL Server refuses to drop a column while a default
									// constraint is bound to it, so the named constraint goes
									// first, then the column, and the column is re-added as NULL
									// with a default constraint of the same name.
									if (iNewSchema < 57)
									{
										//add a chance to update the users last schedule group preference
										DDL("ALTER TABLE dbo.AUSER DROP CONSTRAINT DF_AUSER_ALASTSCHEDGROUPID");
										DDL("ALTER TABLE dbo.AUSER DROP COLUMN ALASTSCHEDGROUPID");
										DDL("ALTER TABLE dbo.AUSER ADD ALASTSCHEDGROUPID uniqueidentifier NULL CONSTRAINT DF_AUSER_ALASTSCHEDGROUPID DEFAULT '{A51ECBE7-792F-45bc-A88D-B16E7E6B1CDD}'");
										iNewSchema = 57;
									}

									if (iNewSchema < 58)
									{
										//Nothing
										iNewSchema = 58;
									}

									if (iNewSchema < 59)
									{
										//Nothing
										iNewSchema = 59;
									}

									if (iNewSchema < 60)
									{
										//Nothing
										iNewSchema = 60;
									}

									// Adding a NOT NULL column with a default makes SQL Server
									// fill every existing row with that GUID, so each foreign key
									// added next needs that GUID to exist in AREGION, or the ALTER
									// fails and the whole update rolls back.
									if (iNewSchema < 61)
									{
										//add region ID to stuff
										//and client/contract region notify location information etc
										DDL("ALTER TABLE ACONTRACT ADD AREGIONID uniqueidentifier DEFAULT '{8236E8D1-CAB1-4797-9C34-93861954AE6A}' NOT NULL");
										DDL("ALTER TABLE ACONTRACT ADD CONSTRAINT FK_CONTRACTREGION FOREIGN KEY (AREGIONID) REFERENCES AREGION(AID);");

										DDL("ALTER TABLE ALOANITEM ADD AREGIONID uniqueidentifier DEFAULT '{8236E8D1-CAB1-4797-9C34-93861954AE6A}' NOT NULL");
										DDL("ALTER TABLE ALOANITEM ADD CONSTRAINT FK_LOANREGION FOREIGN KEY (AREGIONID) REFERENCES AREGION(AID);");

										DDL("ALTER TABLE ADISPATCHZONE ADD AREGIONID uniqueidentifier DEFAULT '{8236E8D1-CAB1-4797-9C34-93861954AE6A}' NOT NULL");
										DDL("ALTER TABLE ADISPATCHZONE ADD CONSTRAINT FK_ZONEREGION FOREIGN KEY (AREGIONID) REFERENCES AREGION(AID);");

										DDL("ALTER TABLE APROJECT ADD AREGIONID uniqueidentifier DEFAULT '{8236E8D1-CAB1-4797-9C34-93861954AE6A}' NOT NULL");
										DDL("ALTER TABLE APROJECT ADD CONSTRAINT FK_PROJECTREGION FOREIGN KEY (AREGIONID) REFERENCES AREGION(AID);");

										DDL("ALTER TABLE ARATE ADD AREGIONID uniqueidentifier DEFAULT '{8236E8D1-CAB1-4797-9C34-93861954AE6A}' NOT NULL");
										DDL("ALTER TABLE ARATE ADD CONSTRAINT FK_RATEREGION FOREIGN KEY (AREGIONID) REFERENCES AREGION(AID);");

										DDL("ALTER TABLE AREPORT ADD AREGIONID uniqueidentifier DEFAULT '{8236E8D1-CAB1-4797-9C34-93861954AE6A}' NOT NULL");
										DDL("ALTER TABLE AREPORT ADD CONSTRAINT FK_REPORTREGION FOREIGN KEY (AREGIONID) REFERENCES AREGION(AID);");

										DDL("ALTER TABLE APARTWAREHOUSE ADD AREGIONID uniqueidentifier DEFAULT '{8236E8D1-CAB1-4797-9C34-93861954AE6A}' NOT NULL");
										DDL("ALTER TABLE APARTWAREHOUSE ADD CONSTRAINT FK_WHSREGION FOREIGN KEY (AREGIONID) REFERENCES AREGION(AID);");

										iNewSchema = 61;
									}


									// Creates the wiki page and file tables; in this step only
									// AWIKIPAGE gets a primary key and an index.
									if (iNewSchema < 62)
									{
										//Embedded files capability (attach files within GarroNex)
										DDL(@"CREATE TABLE [dbo].[AWIKIPAGE] (
	[AID] [uniqueidentifier] NOT NULL ,
	[ACREATED] [datetime] NULL ,
	[AMODIFIED] [datetime] NULL ,
	[ACREATOR] [uniqueidentifier] NULL ,
	[AMODIFIER] [uniqueidentifier] NULL ,
	[AROOTOBJECTID] [uniqueidentifier] NOT NULL ,
	[AROOTOBJECTTYPE] [smallint] NOT NULL ,
	[ATITLE] [nvarchar] (255) NOT NULL ,
	[AWOBJECT] [image] NULL ,
	[AWOBJECTSIZE] [int] NULL ,
	[AINTERNALONLY] [bit] NOT NULL ,
) ON [PRIMARY] TEXTIMAGE_ON [PRIMARY] ");

										DDL("ALTER TABLE [dbo].[AWIKIPAGE] ADD  \t PRIMARY KEY  NONCLUSTERED  \t(  \t\t[AID]  \t)  ON [PRIMARY] ");
										DDL("CREATE  INDEX [IDX_AWIKI1] ON [dbo].[AWIKIPAGE]([AROOTOBJECTID]) ON [PRIMARY]");
										DDL(@"CREATE TABLE [dbo].[AFILE] (
	[AID] [uniqueidentifier] NOT NULL ,
	[ACREATED] [datetime] NOT NULL ,
	[AMODIFIED] [datetime] NOT NULL ,
	[ACREATOR] [uniqueidentifier] NOT NULL ,
	[AMODIFIER] [uniqueidentifier] NOT NULL ,
	[AROOTOBJECTID] [uniqueidentifier] NOT NULL ,
	[AROOTOBJECTTYPE] [smallint] NOT NULL ,
	[AFILETYPE] [smallint] NOT NULL ,
	[ANAME] [nvarchar] (255) NULL , 
    [AFILESIZE] [int] NULL,
	[AFOBJECT] [image] NULL ,
	[AFOBJECTSIZE] [int] NULL ,
) ON [PRIMARY] TEXTIMAGE_ON [PRIMARY] ");
										iNewSchema = 62;
									}

									if (iNewSchema < 63)
									{
										AddNewUserRightToAllSecurityGroups("Object.WikiPage", SecurityLevelTypes.ReadWriteDelete);
										AddNewUserRightToAllSecurityGroups("Object.AyaFile", SecurityLevelTypes.ReadWriteDelete);
										iNewSchema = 63;
									}

									if (iNewSchema < 64)
									{
										DDL("ALTER TABLE dbo.AGLOBAL ADD AMAXFILESIZEMB int NULL");
										iNewSchema = 64;
									}

									if (iNewSchema < 65)
									{
										//Nothing
										iNewSchema = 65;
									}

									if (iNewSchema < 66)
									{
										AddNewUserRightToAllSecurityGroups("Object.GlobalWikiPage", SecurityLevelTypes.ReadWriteDelete);
										iNewSchema = 66;
									}

									if (iNewSchema < 67)
									{
										//Nothing
										iNewSchema = 67;
									}

									if (iNewSchema < 68)
									{
										//To force reset of toolbar layouts due to addition of new tools to metropolis toolbars
										DDLNoUpper("UPDATE AUIUSERFORMSETTING SET ATOOLBARMANAGERLAYOUTSIZE=0");
										DDL("UPDATE AUIEXPLORERBARLAYOUT SET ALAYOUTSIZE=0");

										iNewSchema = 68;
									}



									if (iNewSchema < 69)
									{
										//Nothing
										iNewSchema = 69;
									}


									if (iNewSchema < 70)
									{
										DDLNoUpper("UPDATE AUIUSERFORMSETTING SET ATOOLBARMANAGERLAYOUTSIZE=0");
										DDL("UPDATE AUIEXPLORERBARLAYOUT SET ALAYOUTSIZE=0");
										iNewSchema = 70;
									}


									// Unlike the Firebird step, only ACLIENTNOTIFICATION and
									// ACLIENT.ASENDNOTIFICATIONS are NOT NULL with named default
									// constraints here; the other region flags are nullable bits
									// without defaults.
									if (iNewSchema < 71)
									{
										//Client notification ~ TaskM2001
										//In GarroNex, regions will require the following fields and cmds
										//Email address settings
										//Reply to
										//WBI url

										//Client notification event table
										DDL(@"CREATE TABLE ACLIENTNOTIFYEVENT (
	AID uniqueidentifier NOT NULL,
	ACREATED datetime,
	AMODIFIED datetime,
	ACREATOR uniqueidentifier,
	AMODIFIER uniqueidentifier,
	ACLIENTID uniqueidentifier NOT NULL,
	ADELIVERAFTER datetime,
	AOBJECT image,
	AOBJECTSIZE int) 
 ON [PRIMARY] TEXTIMAGE_ON [PRIMARY] ");

										//Add client ID field and region fields (including CSR)
										DDL("ALTER TABLE ANOTIFYDELIVERYLOG ADD ATOCLIENTID uniqueidentifier");
										DDL(@"ALTER TABLE AREGION ADD ACLIENTNOTIFICATION bit NOT NULL CONSTRAINT [DF_AREGION_ACLIENTNOTIFICATION]  DEFAULT ((0))");
										DDL(@"ALTER TABLE AREGION ADD AREPLYTOEMAIL nvarchar(512)");
										DDL(@"ALTER TABLE AREGION ADD AWBIURL nvarchar(512)");
										DDL(@"ALTER TABLE AREGION ADD ANOTIFYCSRACCEPTED bit");
										DDL(@"ALTER TABLE AREGION ADD ANOTIFYCSRMSG ntext");
										DDL(@"ALTER TABLE AREGION ADD ANOTIFYCSRREJECTED bit");
										DDL(@"ALTER TABLE AREGION ADD ANOTIFYCSRREJECTMSG ntext");
										DDL(@"ALTER TABLE AREGION ADD ANOTIFYNEWWO bit");
										DDL(@"ALTER TABLE AREGION ADD ANOTIFYNEWWOMSG ntext");
										DDL(@"ALTER TABLE AREGION ADD ANOTIFYWOSTATUS bit");
										DDL(@"ALTER TABLE AREGION ADD ANOTIFYWOSTATMSG ntext");
										DDL(@"ALTER TABLE AREGION ADD ANOTIFYWOSTATUSID uniqueidentifier");
										DDL(@"ALTER TABLE AREGION ADD ANOTIFYWOCLOSED bit");
										DDL(@"ALTER TABLE AREGION ADD ANOTIFYWOCLOSEDMSG ntext");
										DDL(@"ALTER TABLE AREGION ADD ANOTIFYWOCLOSEDATTACHWO bit");
										DDL(@"ALTER TABLE AREGION ADD ANOTIFYWOCLOSEDRPT uniqueidentifier");
										DDL(@"ALTER TABLE AREGION ADD ANOTIFYWOFOLLOWUP bit");
										DDL(@"ALTER TABLE AREGION ADD ANOTIFYWOFOLLOWUPMSG ntext");
										DDL(@"ALTER TABLE AREGION ADD ANOTIFYWOFOLLOWUPDAYS INTEGER");

										//Client send notifications bit
										DDL(@"ALTER TABLE ACLIENT ADD ASENDNOTIFICATIONS bit NOT NULL CONSTRAINT [DF_AREGION_ASENDNOTIFICATIONS]  DEFAULT ((1))");

										//user rights
										//Nothing needed as clients and everything else are inuse
										iNewSchema = 71;
									}


									if (iNewSchema < 72)
									{
										//nothing
										iNewSchema = 72;
									}

									if (iNewSchema < 73)
									{
										//nothing
										iNewSchema = 73;
									}

									if (iNewSchema < 74)
									{
										//Add projetcid to POs
										DDL(@"ALTER TABLE APURCHASEORDER ADD APROJECTID uniqueidentifier");
										DDL(@"ALTER TABLE APURCHASEORDER ADD CONSTRAINT FK_POPROJECT FOREIGN KEY (APROJECTID) REFERENCES APROJECT(AID);");
										//user rights
										//Nothing needed as projects and everything else are inuse
										iNewSchema = 74;
									}

									if (iNewSchema < 75)
									{
										//Add serial TEXT fields
										DDL(@"ALTER TABLE AUNIT ADD ATEXT1 NVARCHAR(255)");
										DDL(@"ALTER TABLE AUNIT ADD ATEXT2 NVARCHAR(255)");
										DDL(@"ALTER TABLE AUNIT ADD ATEXT3 NVARCHAR(255)");
										DDL(@"ALTER TABLE AUNIT ADD ATEXT4 NVARCHAR(255)");
										DDL(@"ALTER TABLE APURCHASEORDERRECEIPT ADD ATEXT1 NVARCHAR(255)");
										DDL(@"ALTER TABLE APURCHASEORDERRECEIPT ADD ATEXT2 NVARCHAR(255)");
										iNewSchema = 75;
									}

									if (iNewSchema < 76)
									{
										//Add servicebank loan for service users
										DDL(@"ALTER TABLE AWORKORDERITEMTRAVEL ADD ASERVICEBANKID uniqueidentifier");
										DDL(@"ALTER TABLE AWORKORDERITEMTRAVEL ADD CONSTRAINT FK_WOIT_SBANK FOREIGN KEY (ASERVICEBANKID) REFERENCES ASERVICEBANK(AID);");
										iNewSchema = 76;
									}

									if (iNewSchema < 77)
									{
										//nothing
										iNewSchema = 77;
									}


									// NOT NULL with DEFAULT ((60)) fills every existing AGLOBAL
									// row with 60 when each column is added.
									if (iNewSchema < 78)
									{
										//Labor and travel default minutes on global and user
										DDL(@"ALTER TABLE dbo.AGLOBAL ADD aLaborSchedUserDfltTimeSpan INTEGER NOT NULL DEFAULT ((60))");//0 means off
										DDL(@"ALTER TABLE dbo.AGLOBAL ADD aTravelDfltTimeSpan INTEGER NOT NULL DEFAULT ((60))");
										iNewSchema = 78;
									}

									if (iNewSchema < 79)
									{
										//nothing
										iNewSchema = 79;
									}

									if (iNewSchema < 80)
									{
										//nothing
										iNewSchema = 80;

									}

									if (iNewSchema < 81)
									{
										//Restrict access to security group completion
										DDL(@"ALTER TABLE AREPORT ADD ASECURITYGROUPID uniqueidentifier");
										iNewSchema = 81;
									}

									if (iNewSchema < 82)
									{
										//nothing
										iNewSchema = 82;
									}

									if (iNewSchema < 83)
									{
										//Fix for UI remembered unit info form size and layout issue
										DDL("ALTER TABLE AUIUSERFORMSETTING DROP COLUMN AFORMWIDTH");
										DDL("ALTER TABLE AUIUSERFORMSETTING DROP COLUMN AFORMHEIGHT");
										DDL("ALTER TABLE AUIUSERFORMSETTING DROP COLUMN ASPLITPOSITION1");
										DDL("ALTER TABLE AUIUSERFORMSETTING DROP COLUMN ASPLITPOSITION2");
										DDL("ALTER TABLE AUIUSERFORMSETTING DROP COLUMN ALOCATIONX");
										DDL("ALTER TABLE AUIUSERFORMSETTING DROP COLUMN ALOCATIONY");
										DDL("ALTER TABLE AUIUSERFORMSETTING DROP COLUMN ATOOLBARMANAGERLAYOUTSIZE");
										DDL("ALTER TABLE AUIUSERFORMSETTING DROP COLUMN ATOOLBARMANAGERLAYOUTCONTENT");
										DDL("ALTER TABLE AUIUSERFORMSETTING ADD ALAYOUT NTEXT");

										iNewSchema = 83;
									}

									if (iNewSchema < 84)
									{
										//nothing
										iNewSchema = 84;
									}

									if (iNewSchema < 85)
									{
										//nothing
										iNewSchema = 85;
									}

									if (iNewSchema < 86)
									{
										//Store user description of client request
										DDL(@"ALTER TABLE ACLIENTSERVICEREQUEST ADD AREQUESTEDBY NVARCHAR(255)");
										iNewSchema = 86;
									}

									if (iNewSchema < 87)
									{
										//nothing
										iNewSchema = 87;
									}

									if (iNewSchema < 88)
									{
										//nothing
										iNewSchema = 88;
									}


									if (iNewSchema < 89)
									{
										//SMTP Encryption option
										DDL(@"ALTER TABLE AGLOBAL ADD aNotifyEncryption NVARCHAR(255)");
										iNewSchema = 89;
									}


									if (iNewSchema < 90)
									{
										//Remember user most recent shedule times and view
										DDL(@"ALTER TABLE AUSER ADD ALASTSCHEDSTARTDATE datetime");
										DDL(@"ALTER TABLE AUSER ADD ALASTSCHEDSTOPDATE datetime");
										DDL(@"ALTER TABLE AUSER ADD ALASTSCHEDVIEW SMALLINT");
										iNewSchema = 90;
									}


									if (iNewSchema < 91)
									{
										//User timezone fields
										DDL(@"ALTER TABLE AUSER ADD ATIMEZONEOFFSET DECIMAL(19,5) DEFAULT 9999 NOT NULL");
										iNewSchema = 91;
									}

									// A table can hold only one clustered index, so each CREATE
									// CLUSTERED INDEX here succeeds only on a table without one;
									// the primary keys made earlier in this ladder are
									// NONCLUSTERED, which leaves that slot open. INCLUDE columns
									// are stored in the index leaf without joining the key.
									// ASEARCHDICTIONARY gets both a clustered and a nonclustered
									// index on AWORD.
									if (iNewSchema < 92)
									{
										//Database optimization indexing
										DDL("CREATE CLUSTERED INDEX IDX6_ASERVICEBANK_CREAT ON dbo.ASERVICEBANK (ACREATED) ");
										DDL("CREATE NONCLUSTERED INDEX IDX6_AVENDOR_CVR ON dbo.AVENDOR (AID)INCLUDE (ANAME) ");
										DDL("CREATE NONCLUSTERED INDEX IDX6_AUSRREGION ON dbo.AUSER (AID) INCLUDE ( AREGIONID)  ");
										DDL("CREATE NONCLUSTERED INDEX IDX6_APROJECTIDNAME ON dbo.APROJECT (AID) INCLUDE (ANAME) ");
										DDL("CREATE NONCLUSTERED INDEX IDX6_ACLIENT_CLIENTSELECTOR ON dbo.ACLIENT (ANAME) INCLUDE ( AID, AACTIVE, AREGIONID) ");
										DDL("CREATE NONCLUSTERED INDEX IDX6_ACLIENTDISPZN ON dbo.ACLIENT (AID,ADISPATCHZONEID) INCLUDE (ANAME)  ");
										DDL("CREATE CLUSTERED INDEX IDX6_AWO ON dbo.AWORKORDER (ACREATED) ");
										DDL("CREATE NONCLUSTERED INDEX IDX6_AWORKORDER_CVR ON dbo.AWORKORDER  ( \tAWORKORDERTYPE, \tAID, \tAPROJECTID, \tAFROMPMID, \tAFROMQUOTEID, \tAWORKORDERCATEGORYID, \tACLIENTID ) INCLUDE ( ACREATED, AMODIFIED, AINTERNALREFERENCENUMBER, ACUSTOMERREFERENCENUMBER, AONSITE, ACUSTOMERCONTACTNAME, ASUMMARY, ACLOSED, ASERVICECOMPLETED) ");
										DDL("CREATE NONCLUSTERED INDEX IDX6_AUNITMODEL_CVR2 ON dbo.AUNITMODEL (AUNITMODELCATEGORYID, AID,\tAVENDORID) INCLUDE ( ANAME) ");
										DDL("CREATE NONCLUSTERED INDEX IDX6_AUNITMODELIDVEND ON dbo.AUNITMODEL (AID,AVENDORID) INCLUDE (ANAME,AMODELNUMBER) ");
										DDL("CREATE NONCLUSTERED INDEX IDX6_AUNIT_CVR ON dbo.AUNIT (AID,AUNITMODELID) INCLUDE (ASERIAL,APURCHASEDDATE,ATEXT1,ATEXT2,ATEXT3,ATEXT4) ");
										DDL("CREATE CLUSTERED INDEX IDX6_AWOITEM ON dbo.AWORKORDERITEM (ACREATED) ");
										// Clustering on locale then key stores the text rows
										// physically ordered by that pair.
										DDL("CREATE CLUSTERED INDEX IDX6_ALOCALIZEDTEXT_CL ON dbo.ALOCALIZEDTEXT (ALOCALE,AKEY) ");
										DDL("CREATE NONCLUSTERED INDEX IDX6_ACLIENTNOTIFYEVENT_CREAT ON dbo.ACLIENTNOTIFYEVENT (ACREATED) ");
										DDL("CREATE NONCLUSTERED INDEX IDX6_AADDRESS_CVR ON dbo.AADDRESS (AROOTOBJECTID,AADDRESSTYPE) INCLUDE ( ADELIVERYADDRESS,ACITY,ASTATEPROV,ACOUNTRYCODE,ACOUNTRY,APOSTAL,ALONGITUDE,ALATITUDE) ");
										DDL("CREATE NONCLUSTERED INDEX IDX6_AGRIDFILTER_NAME ON dbo.AGRIDFILTER (ANAME) ");
										DDL("CREATE NONCLUSTERED INDEX IDX6_ASEARCHKEY ON dbo.ASEARCHKEY (AWORDID,ASOURCEOBJECTTYPE,ASOURCEOBJECTID) ");
										DDL("CREATE CLUSTERED INDEX IDX6_ASEARCHDICTIONARY ON dbo.ASEARCHDICTIONARY (AWORD) ");
										DDL("CREATE NONCLUSTERED INDEX IDX6_ASEARCHDICTIONARY_NONCLUST ON dbo.ASEARCHDICTIONARY (AWORD) ");
										DDL("CREATE CLUSTERED INDEX IDX6_ASCHEDULEMARKER_CVR ON dbo.ASCHEDULEMARKER (ASTARTDATE,ASTOPDATE) ");
										DDL("CREATE CLUSTERED INDEX IDX6_AWOIMISCEXP ON dbo.AWORKORDERITEMMISCEXPENSE (ACREATED) ");
										DDL("CREATE CLUSTERED INDEX IDX6_AWOILOA ON dbo.AWORKORDERITEMLOAN (ACREATED) ");
										DDL("CREATE CLUSTERED INDEX IDX6_AWOSVC ON dbo.AWORKORDERSERVICE (ACREATED) ");
										DDL("CREATE NONCLUSTERED INDEX IDX6_AWORKORDERSERVICE_CVR ON dbo.AWORKORDERSERVICE (AWORKORDERID) INCLUDE ( AWORKORDERSTATUSID,ASERVICEDATE,AINVOICENUMBER,ASERVICENUMBER,ACLOSEBYDATE) ");
										DDL("CREATE CLUSTERED INDEX IDX6_AWOIOUT ON dbo.AWORKORDERITEMOUTSIDESERVICE (ACREATED) ");
										DDL("CREATE NONCLUSTERED INDEX IDX6_AWOIOUTSIDESERVICECVR ON dbo.AWORKORDERITEMOUTSIDESERVICE (AWORKORDERITEMID,AVENDORSENTTOID,AVENDORSENTVIAID) INCLUDE ( ARMANUMBER,ATRACKINGNUMBER,AREPAIRCOST,AREPAIRPRICE,ASHIPPINGCOST,ASHIPPINGPRICE,ADATESENT,ASENDERUSERID,ADATEETA,ADATERETURNED) ");
										DDL("CREATE NONCLUSTERED INDEX IDX6_ANOTIFYEVENT_APPLIESTO ON dbo.ANOTIFYEVENT (AAPPLIESTOUSERID) ");
										DDL("CREATE NONCLUSTERED INDEX IDX6_APART_4INVENT ON dbo.APART  (AID,APARTASSEMBLYID,APARTCATEGORYID,AALTERNATIVEWHOLESALERID,AWHOLESALERID,AMANUFACTURERID,APARTNUMBER,AACTIVE,ARETAIL,ACOST) INCLUDE (ANAME,AUPC) ");
										DDL("CREATE NONCLUSTERED INDEX IDX6_APART_CVR ON dbo.APART (AID,APARTASSEMBLYID,APARTCATEGORYID,AMANUFACTURERID) INCLUDE (ANAME,APARTNUMBER,AUPC) ");
										DDL("CREATE CLUSTERED INDEX IDX6_AWOIPRTRQST ON dbo.AWORKORDERITEMPARTREQUEST (ACREATED) ");
										DDL("CREATE CLUSTERED INDEX IDX6_AWOIPRT ON dbo.AWORKORDERITEMPART (ACREATED) ");
										DDL("CREATE NONCLUSTERED INDEX IDX6_AWORKORDERITEMPARTCVR ON dbo.AWORKORDERITEMPART (AWORKORDERITEMID,APARTSERIALID,APARTWAREHOUSEID,APARTID) INCLUDE (AID,AQUANTITY,ACOST,APRICE,ADISCOUNT,ADESCRIPTION,AUSED,ATAXPARTSALEID,AQUANTITYRESERVED) ");
										DDL("CREATE CLUSTERED INDEX IDX6_AWOITRVL ON dbo.AWORKORDERITEMTRAVEL (ACREATED) ");
										DDL("CREATE NONCLUSTERED INDEX IDX6_AWORKORDERITEMTRAVEL_CVR ON dbo.AWORKORDERITEMTRAVEL (AWORKORDERITEMID) INCLUDE (AID,AUSERID,ATRAVELSTARTDATE,ATRAVELSTOPDATE,ATRAVELRATEID,ATRAVELDETAILS,ATRAVELRATEQUANTITY,ANOCHARGEQUANTITY,ADISTANCE,ATAXRATESALEID)  ");
										DDL("CREATE CLUSTERED INDEX IDX6_AWOISCHEDUSR ON dbo.AWORKORDERITEMSCHEDULEDUSER (ACREATED) ");
										DDL("CREATE NONCLUSTERED INDEX IDX6_AWORKORDERITEMSCHEDULEDUSER_CVR ON dbo.AWORKORDERITEMSCHEDULEDUSER (AWORKORDERITEMID) INCLUDE ( AID,AUSERID,AESTIMATEDQUANTITY,ASTARTDATE,ASTOPDATE,ASERVICERATEID) ");
										DDL("CREATE NONCLUSTERED INDEX IDX6_AWOISCHEDULEDUSER_CVR2 ON dbo.AWORKORDERITEMSCHEDULEDUSER (ASTOPDATE,ASTARTDATE,AWORKORDERITEMID) INCLUDE ( AID,AUSERID) ");
										DDL("CREATE CLUSTERED INDEX IDX6_AWOILAB ON dbo.AWORKORDERITEMLABOR (ACREATED) ");
										DDL("CREATE NONCLUSTERED INDEX IDX6_APARTBYWAREHOUSEINVENTORY_APARTID ON dbo.APARTBYWAREHOUSEINVENTORY (APARTID) ");
										iNewSchema = 92;
									}

									if (iNewSchema < 93)
									{
										//nothing
										iNewSchema = 93;
									}

									if (iNewSchema < 94)
									{
										//Saved notification message
										DDL("ALTER TABLE ANOTIFYEVENT ADD ASAVEDMESSAGE nvarchar(1024)");
										iNewSchema = 94;
									}

									if (iNewSchema < 95)
									{
										//nothing
										iNewSchema = 95;
									}

									// Points part requests whose creator has no AUSER row at one
									// fixed GUID before the foreign key is added. The LEFT JOIN
									// with N.AID IS NULL also matches rows whose ACREATOR is NULL,
									// so those receive the GUID too, unlike the NOT IN form in the
									// Firebird step.
									if (iNewSchema < 96)
									{
										//Part request creator must be an existing user
										DDL("UPDATE J SET J.ACREATOR='2ECC77FC-69E2-4A7E-B88D-BD0ECAF36AED' FROM AWORKORDERITEMPARTREQUEST J LEFT JOIN AUSER N ON N.AID = J.ACREATOR WHERE N.AID IS NULL ");
										DDL("ALTER TABLE [dbo].[AWORKORDERITEMPARTREQUEST] ADD  \tCONSTRAINT [FK_WOIPTRQST_CREATOR] FOREIGN KEY  \t( \t\t[ACREATOR] \t) REFERENCES [dbo].[AUSER] ( \t\t[AID] \t) ");
										iNewSchema = 96;
									}

									// Besides dropping AACTIVE, this restates ASAVEDMESSAGE as
									// NULL-able; Firebird relaxed that column at the < 95 step,
									// while here it was added without NOT NULL at 94.
									if (iNewSchema < 97)
									{
										DDL("ALTER TABLE AWORKORDERITEMLOAN DROP COLUMN AACTIVE;");
										DDL("ALTER TABLE ANOTIFYEVENT ALTER COLUMN ASAVEDMESSAGE NVARCHAR(1024) NULL");
										iNewSchema = 97;
									}

									if (iNewSchema < 98)
									{
										//Client notification identifyllin
										DDL("ALTER TABLE ANOTIFYEVENT ADD ACREATED datetime NULL");
										iNewSchema = 98;
									}


									if (iNewSchema < 99)
									{
										//SMTP keepretrying option
										DDL(@"ALTER TABLE AGLOBAL ADD ASMTPRETRY BIT");
										iNewSchema = 99;
									}

									if (iNewSchema < 100)
									{
										//Form Customization option
										DDL("ALTER TABLE AGLOBAL ADD AFORMCUSTOM NTEXT");
										iNewSchema = 100;
									}

									if (iNewSchema < 101)
									{
										//Workorder item units as separate from units used in service
										AddNewUserRightToAllSecurityGroups("Object.WorkorderItemUnit", SecurityLevelTypes.ReadWriteDelete);
										iNewSchema = 101;
									}

									if (iNewSchema < 102)
									{
										//clean up duplicate effort right object
										DDLNoUpper("DELETE FROM AUSERRIGHT WHERE ARIGHT='Object.Workorder'");
										iNewSchema = 102;
									}

									if (iNewSchema < 103)
									{
										//Add signature to workorder service WBI and server
										DDL("ALTER TABLE AWORKORDERSERVICE ADD ASIGNATURE NTEXT");
										DDL("ALTER TABLE AWORKORDERSERVICE ADD ASIGNED DATETIME NULL");
										iNewSchema = 103;
									}

									if (iNewSchema < 104)
									{
										//Add service WOreports texts
										DDL("ALTER TABLE AGLOBAL ADD ASIGNATURETITLE NTEXT");
										DDL("ALTER TABLE AGLOBAL ADD ASIGNATUREHEADER NTEXT");
										DDL("ALTER TABLE AGLOBAL ADD ASIGNATUREFOOTER NTEXT");

										iNewSchema = 104;
									}

									if (iNewSchema < 105)
									{
										//Nothing
										iNewSchema = 105;
									}

									if (iNewSchema < 106)
									{
										//Reposition of some default toolbar buttons due to grid navigation changes
										DDL("UPDATE AUIEXPLORERBARLAYOUT SET ALAYOUTSIZE=0");
										iNewSchema = 106;
									}

									if (iNewSchema < 107)
									{
										//Nothing
										iNewSchema = 107;
									}

									if (iNewSchema < 108)
									{
										//Last list view settings and main grid
										DDL("ALTER TABLE AUSER ADD AMAINGRIDLASTROWCOUNT INT");
										DDL("ALTER TABLE AUSER ADD ASCHEDULELASTVIEWOPENONLY BIT");
										DDL("ALTER TABLE AUSER ADD ASCHEDULELASTPRINTSETTINGS NTEXT");
										iNewSchema = 108;
									}

									if (iNewSchema < 109)
									{
										//Schedule user non current day default start time
										DDL("ALTER TABLE AGLOBAL ADD ASCHEDUSERNONTODAYSTARTTIME DATETIME NULL");
										iNewSchema = 109;
									}

									if (iNewSchema < 110)
									{
										//main grid refresh
										DDL("ALTER TABLE AGLOBAL ADD AMAINGRIDAUTOREFRESH BIT");
										iNewSchema = 110;
									}

									if (iNewSchema < 111)
									{
										//nothing
										iNewSchema = 111;
									}

									if (iNewSchema < 112)
									{
										//nothing
										iNewSchema = 112;
									}

									if (iNewSchema < 113)
									{
										//nothing
										iNewSchema = 113;
									}

									if (iNewSchema < 114)
									{
										//region wide notification settings
										DDL(" CREATE TABLE AREGIONNOTIFYSTAT (   AID UNIQUEIDENTIFIER NOT NULL,   AREGIONID UNIQUEIDENTIFIER NOT NULL,   ACREATED DATETIME,   AMODIFIED DATETIME,   ACREATOR UNIQUEIDENTIFIER,   AMODIFIER UNIQUEIDENTIFIER,   AACTIVE BIT DEFAULT 0 NOT NULL,   ANOTIFYWOSTATMSG NTEXT,   ANOTIFYWOSTATUSID UNIQUEIDENTIFIER,   AWOREPORTID UNIQUEIDENTIFIER   ); ");
										DDL("ALTER TABLE AREGIONNOTIFYSTAT ADD CONSTRAINT FK_RGN_NTFY_STAT FOREIGN KEY (AREGIONID) REFERENCES AREGION(AID);");
										iNewSchema = 114;
									}

									if (iNewSchema < 115)
									{
										//region notification items are populated after the schema update
										iNewSchema = 115;
									}

									if (iNewSchema < 116)
									{
										//Regions - notify quote status changes
										DDL("ALTER TABLE AREGION ADD ANOTIFYQUOTESTATUS BIT");
										DDL("ALTER TABLE AREGION ADD ANOTIFYQUOTESTATMSG NTEXT");
										DDL("ALTER TABLE AREGION ADD ANOTIFYQUOTESTATUSTYPE SMALLINT");
										DDL("ALTER TABLE AREGION ADD ANOTIFYQUOTESTATUSRPT UNIQUEIDENTIFIER");
										iNewSchema = 116;
									}

									if (iNewSchema < 117)
									{
										//nothing
										iNewSchema = 117;
									}

									if (iNewSchema < 118)
									{
										//unit label caches are recomputed after the schema update
										iNewSchema = 118;
									}

									if (iNewSchema < 119)
									{
										//nothing
										iNewSchema = 119;
									}

									if (iNewSchema < 120)
									{
										DDL("UPDATE AUIEXPLORERBARLAYOUT SET ALAYOUTSIZE=0");
										iNewSchema = 120;
									}

									if (iNewSchema < 121)
									{
										//nothing
										iNewSchema = 121;
									}

									if (iNewSchema < 122)
									{
										//nothing
										iNewSchema = 122;
									}

									if (iNewSchema < 123)
									{
										//nothing
										iNewSchema = 123;
									}

									if (iNewSchema < 124)
									{
										//nothing
										iNewSchema = 124;
									}

									if (iNewSchema < 125)
									{
										//nothing
										iNewSchema = 125;
									}

									if (iNewSchema < 126)
									{
										//nothing
										iNewSchema = 126;
									}

									if (iNewSchema < 127)
									{
										//nothing
										iNewSchema = 127;
									}

									if (iNewSchema < 128)
									{
										//nothing
										iNewSchema = 128;
									}

									// Same starting-number test as in the Firebird ladder, placed
									// after the < 128 step so it fires for every database that
									// entered below 119.
									if (iStart < 119)
									{
										DDL("UPDATE AUIEXPLORERBARLAYOUT SET ALAYOUTSIZE=0");
									}

									if (iNewSchema < 129)
									{
										//nothing
										iNewSchema = 129;
									}

									if (iNewSchema < 130)
									{
										//nothing
										iNewSchema = 130;
									}

									// NOT NULL DEFAULT 0 fills existing markers with 0; the iStart
									// < 131 pass after commit marks the ones already past their
									// stop date.
									if (iNewSchema < 131)
									{
										//Schedule marker completed flag
										DDL("ALTER TABLE ASCHEDULEMARKER ADD ACOMPLETED BIT NOT NULL DEFAULT 0");
										iNewSchema = 131;
									}

									if (iNewSchema < 132)
									{
										//nothing
										iNewSchema = 132;
									}

									if (iNewSchema < 133)
									{
										//Added schedule markers list - recustomize grid
										DDL("UPDATE AUIEXPLORERBARLAYOUT SET ALAYOUTSIZE=0");
										iNewSchema = 133;
									}

									if (iNewSchema < 134)
									{
										//Template fresh prices
										DDL("ALTER TABLE AWORKORDER ADD ATEMPLATEFRESHPRICE BIT NOT NULL DEFAULT 0");
										iNewSchema = 134;
									}

									if (iNewSchema < 135)
									{
										//Integration fix for bad index
										DDL("DROP INDEX [dbo].[AINTEGRATIONMAP].[IDX_AINTEGRATIONMAP2]");
										DDL("CREATE  UNIQUE  INDEX [IDX_AINTEGRATIONMAP2] ON [dbo].[AINTEGRATIONMAP]([AROOTOBJECTID], [AROOTOBJECTTYPE] ,[AINTEGRATIONID]) ON [PRIMARY]");
										iNewSchema = 135;
									}

									// Sent as one batch holding several statements, the -- lines
									// being SQL comments inside it. The two reset-then-recompute
									// pairs follow the Firebird order: each column is zeroed
									// first, so inventory rows with no open order item end at
									// zero.
									if (iNewSchema < 136)
									{
										//Inventory fix to get rid of any bad data left over from bug #3585
										DDL(@"-- Delete 'closed none received' orphan poitems
delete APURCHASEORDERITEM from APURCHASEORDERITEM
left outer join APURCHASEORDER on APURCHASEORDERITEM.APURCHASEORDERID = APURCHASEORDER.AID
where APURCHASEORDER.ASTATUS=6;

-- Fix 'Closed - partially received' po items with mismatching quantities
update APURCHASEORDERITEM set AQUANTITYORDERED=AQUANTITYRECEIVED, ACLOSED=1 from APURCHASEORDERITEM
left outer join APURCHASEORDER on APURCHASEORDERITEM.APURCHASEORDERID = APURCHASEORDER.AID
where APURCHASEORDER.ASTATUS=4;

-- **** FIX INVENTORY ON ORDER ****
-- Reset all ON ORDER to zero
update APARTBYWAREHOUSEINVENTORY set AQUANTITYONORDER=0;
-- Update on order to actual values in PO Items
update APARTBYWAREHOUSEINVENTORY
set AQUANTITYONORDER=zACTUAL.zActualQuantityOnOrder
from(
select APURCHASEORDERITEM.APARTID, APURCHASEORDERITEM.APARTWAREHOUSEID, APURCHASEORDERITEM.AQUANTITYORDERED-APURCHASEORDERITEM.AQUANTITYRECEIVED as zActualQuantityOnOrder
from APURCHASEORDERITEM
where APURCHASEORDERITEM.ACLOSED=0
) as zACTUAL
where
zACTUAL.APARTWAREHOUSEID= APARTBYWAREHOUSEINVENTORY.APARTWAREHOUSEID and 
zACTUAL.APARTID=APARTBYWAREHOUSEINVENTORY.APARTID;
-- *** FIX INVENTORY COMMITTED  ***
-- Reset all on order committed to zero
update APARTBYWAREHOUSEINVENTORY set AQTYONORDERCOMMITTED = 0;
-- Update on order committed to actual values in PO Items
update APARTBYWAREHOUSEINVENTORY
set AQTYONORDERCOMMITTED=zACTUAL.zActualQuantityOnOrder
from(
select APURCHASEORDERITEM.APARTID, APURCHASEORDERITEM.APARTWAREHOUSEID, APURCHASEORDERITEM.AQUANTITYORDERED-APURCHASEORDERITEM.AQUANTITYRECEIVED as zActualQuantityOnOrder
from APURCHASEORDERITEM
where APURCHASEORDERITEM.ACLOSED=0 and APURCHASEORDERITEM.AWORKORDERITEMPARTREQUESTID is not null
) as zACTUAL
where
zACTUAL.APARTWAREHOUSEID= APARTBYWAREHOUSEINVENTORY.APARTWAREHOUSEID and 
zACTUAL.APARTID=APARTBYWAREHOUSEINVENTORY.APARTID;");
										iNewSchema = 136;
									}
									break;
								}
							// Any other database type lands here; the exception is caught below,
							// rolled back and rethrown inside the FATAL ERROR wrapper.
							default:
								{
									throw new ApplicationException("DBManager-SchemaUpdate: UNKNOWN DB TYPE");
								}

						}


						// Writes iNewSchema back through a parameter. When the database was
						// already at or above 136 no step ran, so the same number is written back;
						// a database started at 200 stores 200 again.
						cmd = DBUtil.GetCommandFromSQL("UPDATE AGLOBALEX SET ADBSCHEMA=@aNewSchema;");
						cmd.AddInParameter("@aNewSchema", DbType.Int32, iNewSchema);
						DBUtil.DB.ExecuteNonQuery(cmd, _tr);
						// Commit is the last statement in the try; an exception before it, from
						// any step or from the number write, leaves the stored schema number as it
						// was once the rollback completes.
						_tr.Commit();
					}
					catch (Exception e)
					{
						// Rollback comes before the rethrow, and the new ApplicationException
						// keeps the original as InnerException while appending its Message to the
						// fixed banner text.
						_tr.Rollback();
						throw new ApplicationException("\r\n\r\n*** FATAL ERROR SCHEMA UPDATE FAILED ***\r\nCONTACT TECHNICAL SUPPORT IMMEDIATELY\r\n\r\n" + e.Message, e);
					}
					finally
					{
						// Runs on success and failure alike; none of the passes below use _cn.
						_cn.Close();
					}
				}





				//Things to do for ANY upgrading version

				if (iStart < 61)
				{
					//Default region ID's
					DDLNoTrans("UPDATE ACONTRACT SET AREGIONID = '{8236E8D1-CAB1-4797-9C34-93861954AE6A}'");
					// From here on no call passes _tr, and the new schema number is already
					// committed, so a later call starts from that number and these passes run only
					// in the call that did the upgrade. This block writes one fixed region GUID
					// into every row of eight tables, replacing whatever region each row held.
					DDLNoTrans("UPDATE ALOANITEM SET AREGIONID = '{8236E8D1-CAB1-4797-9C34-93861954AE6A}'");
					DDLNoTrans("UPDATE ADISPATCHZONE SET AREGIONID = '{8236E8D1-CAB1-4797-9C34-93861954AE6A}'");
					DDLNoTrans("UPDATE APROJECT SET AREGIONID = '{8236E8D1-CAB1-4797-9C34-93861954AE6A}'");
					DDLNoTrans("UPDATE ARATE SET AREGIONID = '{8236E8D1-CAB1-4797-9C34-93861954AE6A}'");
					DDLNoTrans("UPDATE AREPORT SET AREGIONID = '{8236E8D1-CAB1-4797-9C34-93861954AE6A}'");
					// AWORKORDER is updated here although the < 61 step adds no column to it, so
					// this statement relies on AWORKORDER.AREGIONID existing already.
					DDLNoTrans("UPDATE AWORKORDER SET AREGIONID = '{8236E8D1-CAB1-4797-9C34-93861954AE6A}'");
					DDLNoTrans("UPDATE APARTWAREHOUSE SET AREGIONID = '{8236E8D1-CAB1-4797-9C34-93861954AE6A}'");
				}

				// Gives every AGLOBAL row the value 50 in the column added at the < 64 step.
				if (iStart < 64)
				{
					//Max file size value default
					DDLNoTrans("UPDATE AGLOBAL SET AMAXFILESIZEMB = 50");
				}

				// Writes one placeholder reply-to string into every region, so all regions hold
				// the same text in the NOT NULL column added at < 71 until someone edits it.
				if (iStart < 71)
				{
					//Default region value 
					DDLNoTrans("UPDATE AREGION SET AREPLYTOEMAIL = 'youremail.here.com'");
				}

				if (iStart < 98)
				{
					//Populate notification list created date for existing notifications
					GARRATO.Data.DBCommandWrapper c = DBUtil.GetCommandFromSQL("UPDATE ANOTIFYEVENT SET ACREATED=@CREATED");
					// The value is the current working time passed through DBUtil.ToUTC; every
					// existing notification row gets that one timestamp.
					c.AddInParameter("@Created", DbType.DateTime, DBUtil.ToUTC(DBUtil.CurrentWorkingDateTime));
					// Executed without _tr and without a WHERE, so each row of ANOTIFYEVENT is
					// updated.
					DBUtil.DB.ExecuteNonQuery(c);

				}

				if (iStart < 104)
				{
					//Set new signature texts of service WO Report
					DDLNoTrans("UPDATE AGLOBAL SET ASIGNATURETITLE = 'Please sign below'");
					// Only the title and header get text; the footer column stays as the < 104
					// step left it.
					DDLNoTrans("UPDATE AGLOBAL SET ASIGNATUREHEADER = 'By signing below you agree to terms for service provided'");
				}


				if (iStart < 110)
				{
					// Sets the refresh flag on every AGLOBAL row, whatever the column held after
					// the < 110 step.
					DDLNoTrans("UPDATE AGLOBAL SET AMAINGRIDAUTOREFRESH=1");
				}


				if (iStart < 131)
				{
					//Populate ACOMPLETED field on all schedule markers with completed if the stopdate is < now
					GARRATO.Data.DBCommandWrapper c = DBUtil.GetCommandFromSQL("UPDATE ASCHEDULEMARKER SET ACOMPLETED=1 WHERE ASTOPDATE < @NOW");
					// A marker whose stop date is earlier than now, in the same ToUTC form, gets
					// ACOMPLETED = 1; one ending later, or with a NULL stop date, keeps 0, since a
					// NULL never compares as less.
					c.AddInParameter("@NOW", DbType.DateTime, DBUtil.ToUTC(DBUtil.CurrentWorkingDateTime));
					DBUtil.DB.ExecuteNonQuery(c);
				}


				// The localized text passes share one pattern: for every locale returned by
				// LocaleList.GetList, a new LocalizedText is given the locale, a key and English
				// display text, then saved. A database starting at 3 receives all of them, in
				// ascending threshold order up to the iStart < 134 pass, before the conversion
				// passes that follow.
				if (iStart < 5)
				{

					// GetList is called afresh for each pass, so every pass sees the locale list
					// as it stands at that moment.
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;

						LocalizedText r;

						// Each key gets a fresh object from NewItem; r is reused only as a
						// variable, never to save the same object a second time.
						r = LocalizedText.NewItem();

						r.Locale = s;
						r.Key = "Address.Label.CopyToPhysical";
						r.DisplayText = "Copy to physical address";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Address.Label.CopyToPostal";
						r.DisplayText = "Copy to postal address";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Common.Label.Description";
						r.DisplayText = "Description";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Common.Label.Name";
						r.DisplayText = "Name";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Error.Object.DuplicateNameWarning";
						r.DisplayText = "Warning: There is an existing item in the database with the same name";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UI.Help.License";
						r.DisplayText = "License";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "User.Label.MustBeScheduleable";
						r.DisplayText = "This user must be a Scheduleable User type to preserve data history";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "User.Label.MustBeActive";
						r.DisplayText = "This user must be active as it has open schedule items";
						r.Save();
					}
				}

				if (iStart < 8)
				{

					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{

						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UI.Label.FilterAvailableTo";
						r.DisplayText = "Available to";
						r.Save();


						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UI.Label.AnyUser";
						r.DisplayText = "All users";
						r.Save();


						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UI.Label.FilterNone";
						r.DisplayText = "No filter";
						r.Save();


						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UI.Label.FilterUnsaved";
						r.DisplayText = "Unsaved filter";
						r.Save();


						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UI.Label.FirstRowsAll";
						r.DisplayText = "All rows";
						r.Save();


						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UI.Label.FirstRows100";
						r.DisplayText = "First 100 rows";
						r.Save();


						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UI.Label.FirstRows500";
						r.DisplayText = "First 500 rows";
						r.Save();


						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UI.Label.FirstRows1000";
						r.DisplayText = "First 1000 rows";
						r.Save();


						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "GridFilter.Label.Name";
						r.DisplayText = "Filter name";
						r.Save();


						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "O.GridFilter";
						r.DisplayText = "GridFilter";
						r.Save();

					}

					//remove halfastep terminology
					{
						// Removes the O.PartBin key for every locale at once rather than per
						// locale, with a command run without _tr.
						GARRATO.Data.DBCommandWrapper c = DBUtil.GetCommandFromSQL("DELETE FROM ALOCALIZEDTEXT WHERE AKEY='O.PartBin'");
						DBUtil.DB.ExecuteNonQuery(c);
					}
				}

				if (iStart < 9)
				{

					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{

						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "RateUnitChargeDescription.Label.NamePlural";
						r.DisplayText = "Plural name";
						r.Save();

					}
				}

				if (iStart < 14)
				{

					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{

						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "O.Workorder.Close";
						r.DisplayText = "Close work order";
						r.Save();
					}
				}

				if (iStart < 20)
				{

					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{

						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "ClientServiceRequest.Label.List";
						r.DisplayText = "Customer service requests";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "ClientServiceRequest.Label.Status";
						r.DisplayText = "Status";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "ClientServiceRequest.Label.Title";
						r.DisplayText = "Title";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "ClientServiceRequest.Label.Details";
						r.DisplayText = "Details";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "ClientServiceRequestStatus.Accepted";
						r.DisplayText = "Accepted";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "ClientServiceRequestStatus.Declined";
						r.DisplayText = "Declined";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "ClientServiceRequestStatus.Open";
						r.DisplayText = "Open";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "ClientServiceRequestPriority.NotUrgent";
						r.DisplayText = "Not urgent";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "ClientServiceRequestPriority.ASAP";
						r.DisplayText = "ASAP";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "ClientServiceRequestPriority.Emergency";
						r.DisplayText = "Emergency";
						r.Save();
					}
				}

				if (iStart < 22)
				{

					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{

						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "ClientServiceRequest.Label.AcceptToNew";
						r.DisplayText = "Accept to new work order";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "ClientServiceRequest.Label.AcceptToExisting";
						r.DisplayText = "Accept to existing work order";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "ClientServiceRequest.Label.Reject";
						r.DisplayText = "Reject service request";
						r.Save();

					}
				}


				if (iStart < 25)
				{
					//fix error in email sent time description
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						// Unlike the other passes, this one loads an existing row per locale and
						// edits it in place instead of creating a new one.
						LocalizedText r = LocalizedText.GetItem("NotifyDeliveryLog.Label.List", s);
						// String.Replace changes every occurrence, so a text such as "last 30
						// days" becomes "last 7 days", and a longer number containing 30, such as
						// 300, would become 70.
						r.DisplayText = r.DisplayText.Replace("30", "7");
						r.Save();
					}
				}

				if (iStart < 27)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{

						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "ClientServiceRequest.Label.Event.Created";
						r.DisplayText = "Client service request - New";
						r.Save();
					}
				}


				if (iStart < 30)
				{
					//update UI rows etc with additions
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{

						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Workorder.Label.Error.PartRequestsUnOrdered";
						r.DisplayText = "This operation can not be completed - One or more unordered part requests need to be removed first.";
						r.Save();


						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UI.Label.DateRange.LastWeek";
						r.DisplayText = "Week - Previous";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UI.Label.DateRange.Yesterday";
						r.DisplayText = "Yesterday";
						r.Save();
					}
				}

				if (iStart < 32)
				{
					//update UI rows etc with additions
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{

						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "LoanItem.Label.RateHour";
						r.DisplayText = "Hour rate";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "LoanItem.Label.RateHalfDay";
						r.DisplayText = "Half day rate";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "LoanItem.Label.RateDay";
						r.DisplayText = "Day rate";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "LoanItem.Label.RateWeek";
						r.DisplayText = "Week rate";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "LoanItem.Label.RateMonth";
						r.DisplayText = "Month rate";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "LoanItem.Label.RateYear";
						r.DisplayText = "Year rate";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "WorkorderItemLoan.Label.Quantity";
						r.DisplayText = "Rate quantity";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "WorkorderItemLoan.Label.Rate";
						r.DisplayText = "Rate";
						r.Save();
					}
				}

				if (iStart < 33)
				{
					//update UI rows etc with additions
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{

						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "WorkorderItemLoan.Label.RateAmount";
						r.DisplayText = "Rate amount";
						r.Save();
					}
				}

				if (iStart < 34)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{

						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Error.Object.DuplicateSerialWarning";
						r.DisplayText = "Warning: There is an existing item in the database with the same serial number";
						r.Save();

					}
				}

				if (iStart < 35)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{

						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "LoanItem.Label.RateNone";
						r.DisplayText = "-";
						r.Save();

					}
				}

				if (iStart < 37)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{

						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UI.Toolbar.Schedule.ShowClosed";
						r.DisplayText = "Display Open / Closed (and open) work orders";
						r.Save();

					}
				}

				if (iStart < 38)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{

						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UI.Toolbar.Schedule.TimeLineView";
						r.DisplayText = "Display single day view as time line / regular";
						r.Save();

					}
				}

				if (iStart < 39)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{

						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UI.Toolbar.Schedule.PrintWorkorders";
						r.DisplayText = "Print selected work orders";
						r.Save();

					}
				}

				if (iStart < 41)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{

						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Workorder.Label.ListAll";
						r.DisplayText = "List all work orders";
						r.Save();

					}
				}

				if (iStart < 43)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{

						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UI.Menu.MRU";
						r.DisplayText = "Recent...";
						r.Save();

					}
				}

				if (iStart < 45)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{

						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Workorder.Label.TemplateDescription";
						r.DisplayText = "Template description";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "O.WorkorderQuoteTemplate";
						r.DisplayText = "Quote template";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "O.WorkorderServiceTemplate";
						r.DisplayText = "Service template";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "O.WorkorderPreventiveMaintenanceTemplate";
						r.DisplayText = "Preventive maintenance template";
						r.Save();
					}
				}


				if (iStart < 47)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{

						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Global.Label.WorkorderClosedStatus.Description";
						r.DisplayText = "If a status is selected here, a work order will be set to this status automatically when closed by a user in GarroNex or GarroNexWBI.";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Global.Label.WorkorderClosedStatus";
						r.DisplayText = "Workorder closed status";
						r.Save();
					}
				}

				// The phone labels saved here, Business, Fax, Home, Mobile and Pager for Phone1 to
				// Phone5, match the mapping the iStart < 49 conversion uses when it fills those
				// columns from typed phones.
				if (iStart < 48)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{

						string s = l.Locale;
						LocalizedText r;

						//client
						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Client.Label.ContactNotes";
						r.DisplayText = "Other contacts";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Client.Label.Contact";
						r.DisplayText = "Contact";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Client.Label.Phone1";
						r.DisplayText = "Business";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Client.Label.Phone2";
						r.DisplayText = "Fax";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Client.Label.Phone3";
						r.DisplayText = "Home";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Client.Label.Phone4";
						r.DisplayText = "Mobile";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Client.Label.Phone5";
						r.DisplayText = "Pager";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Client.Label.Email";
						r.DisplayText = "Email";
						r.Save();

						//vendor

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Vendor.Label.ContactNotes";
						r.DisplayText = "Other contacts";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Vendor.Label.Contact";
						r.DisplayText = "Contact";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Vendor.Label.Phone1";
						r.DisplayText = "Business";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Vendor.Label.Phone2";
						r.DisplayText = "Fax";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Vendor.Label.Phone3";
						r.DisplayText = "Home";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Vendor.Label.Phone4";
						r.DisplayText = "Mobile";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Vendor.Label.Phone5";
						r.DisplayText = "Pager";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Vendor.Label.Email";
						r.DisplayText = "Email";
						r.Save();

						//headoffice

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "HeadOffice.Label.ContactNotes";
						r.DisplayText = "Other contacts";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "HeadOffice.Label.Contact";
						r.DisplayText = "Contact";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "HeadOffice.Label.Phone1";
						r.DisplayText = "Business";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "HeadOffice.Label.Phone2";
						r.DisplayText = "Fax";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "HeadOffice.Label.Phone3";
						r.DisplayText = "Home";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "HeadOffice.Label.Phone4";
						r.DisplayText = "Mobile";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "HeadOffice.Label.Phone5";
						r.DisplayText = "Pager";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "HeadOffice.Label.Email";
						r.DisplayText = "Email";
						r.Save();
					}
				}


				if (iStart < 50)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{

						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "ScheduleMarker.Label.FollowUp";
						r.DisplayText = "Follow up";
						r.Save();

					}
				}


				if (iStart < 52)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{

						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UnitNameDisplayFormats.Label.ModelNumberModelSerial";
						r.DisplayText = "Model number, model name, serial number";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UnitNameDisplayFormats.Label.ModelModelNumberSerial";
						r.DisplayText = "Model name, model number, serial number";
						r.Save();
					}
				}

				if (iStart < 53)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{

						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UnitModel.Label.VendorID";
						r.DisplayText = "Unit model vendor";
						r.Save();
					}
				}

				if (iStart < 56)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{

						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UI.Label.DeleteWorkorderPrompt";
						r.DisplayText = "Are you sure you want to delete this Workorder permanently?";
						r.Save();
					}
				}

				if (iStart < 58)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{

						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UI.Command.Edit";
						r.DisplayText = "Edit";
						r.Save();


						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UI.Label.TimeSpan.WithinTheHour";
						r.DisplayText = "Within the hour";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UI.Label.AllDay";
						r.DisplayText = "All day";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "User.Label.Status";
						r.DisplayText = "Status";
						r.Save();
					}

				}


				if (iStart < 59)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UI.Go.Home";
						r.DisplayText = "Home";
						r.Save();
					}
				}

				if (iStart < 65)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UI.Toolbar.PrintPreview";
						r.DisplayText = "Print preview";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UI.Toolbar.PageSetup";
						r.DisplayText = "Page setup";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "O.WikiPage";
						r.DisplayText = "Wiki page";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "O.AyaFile";
						r.DisplayText = "Embedded file";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "AyaFile.Error.FileTooLarge";
						// The {0} placeholder is stored as part of the text, unfilled.
						r.DisplayText = "File size exceeds limit of {0}";
						r.Save();


						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "AyaFile.Label.FileSize";
						r.DisplayText = "Size";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "AyaFile.Label.FileSizeStored";
						r.DisplayText = "Size stored";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "AyaFile.Label.FileType";
						r.DisplayText = "Type";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "WikiPage.Label.InternalOnly";
						r.DisplayText = "Internal users only";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "WikiPage.Label.Title";
						r.DisplayText = "Title";
						r.Save();

					}
				}

				if (iStart < 67)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "O.GlobalWikiPage";
						r.DisplayText = "Global Wiki page";
						r.Save();


					}
				}



				if (iStart < 69)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "AyaFile.Label.Source";
						r.DisplayText = "Source";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "AyaFile.Label.List";
						r.DisplayText = "Files in database";
						r.Save();

					}
				}






				if (iStart < 72)
				{
					//Client notification
					//group region fields
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Client.Label.Notification";
						r.DisplayText = "Send client notifications";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Region.Label.ReplyToEmailAddress";
						r.DisplayText = "Reply to email address";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Region.Label.WBIUrl";
						r.DisplayText = "GarroNex WBI url address";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Region.Label.ClientNotifyMessage";
						r.DisplayText = "Message to send to client";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Region.Label.CSRAccepted";
						r.DisplayText = "CSR accepted";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Region.Label.CSRRejected";
						r.DisplayText = "CSR rejected";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Region.Label.NewWO";
						r.DisplayText = "New WO";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Region.Label.WOStatusChanged";
						r.DisplayText = "WO status changed";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Region.Label.WOClosedEmailed";
						r.DisplayText = "WO Closed";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Region.Label.WOFollowUp";
						r.DisplayText = "WO follow up";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Region.Label.AttachWorkorder";
						r.DisplayText = "Attach workorder report";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Region.Label.FollowUpDays";
						r.DisplayText = "Days after work order closed";
						r.Save();

					}
				}


				if (iStart < 73)
				{
					//Project ID in PO
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "PurchaseOrder.Label.ShowPartsAllVendors";
						r.DisplayText = "Select from any vendor's part";
						r.Save();
					}
				}




				if (iStart < 75)
				{
					//Unit serial text fields
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Unit.Label.Text1";
						r.DisplayText = "Text1";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Unit.Label.Text2";
						r.DisplayText = "Text2";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Unit.Label.Text3";
						r.DisplayText = "Text3";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Unit.Label.Text4";
						r.DisplayText = "Text4";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "PurchaseOrderReceipt.Label.Text1";
						r.DisplayText = "Text1";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "PurchaseOrderReceipt.Label.Text2";
						r.DisplayText = "Text2";
						r.Save();

					}
				}



				if (iStart < 77)
				{

					//update UI rows etc with additions
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{

						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Workorder.Label.GenerateUnit";
						r.DisplayText = "Generate unit from selected part";
						r.Save();
					}
				}


				if (iStart < 78)
				{
					//update UI rows etc with additions
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{

						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Global.Label.LaborSchedUserDfltTimeSpan";
						r.DisplayText = "Scheduled / Labor default minutes";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Global.Label.TravelDfltTimeSpan";
						r.DisplayText = "Travel default minutes";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Global.Label.LaborSchedUserDfltTimeSpan.Description";
						r.DisplayText = "Scheduled Users/Labor default time span for new records (minutes). 0 = off";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Global.Label.TravelDfltTimeSpan.Description";
						r.DisplayText = "Travel default time span for new records (minutes). 0 = off";
						r.Save();
					}
				}

				if (iStart < 79)
				{
					//update UI rows etc with additions
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{

						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Global.Label.MaxFileSizeMB";
						r.DisplayText = "Maximum embedded file size";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Global.Label.MaxFileSizeMB.Description";
						r.DisplayText = "Largest single file size in megabytes that can be stored embedded in the database";
						r.Save();
					}
				}

				if (iStart < 80)
				{
					//update UI rows etc with additions
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UI.Go.Inventory.PurchaseOrderReceiptsDetailed";
						r.DisplayText = "Items";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UI.Go.Inventory.PurchaseOrdersDetailed";
						r.DisplayText = "Items";
						r.Save();



					}
				}


				if (iStart < 81)
				{
					//update UI rows etc with additions
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Report.Label.SecurityGroupID";
						r.DisplayText = "Restrict to security group";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Global.Label.DefaultServiceTemplateID.Description";
						r.DisplayText = "Template used globally when no other more specific template is in effect";
						r.Save();
					}
				}


				if (iStart < 82)
				{
					//update UI rows etc with additions
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Part.Error.TrackSerialHasInventory";
						r.DisplayText = "Track serial numbers can not be turned on as this part still has items in inventory.";
						r.Save();

					}
				}

				if (iStart < 84)
				{
					//Fill in stop words per locale
					//Limit size to 1024 chars
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;
						// Chooses stop-word text by the locale's name; the three named locales get
						// their own lists and every other locale falls to the default list. Each
						// branch creates the same seven keys, StopWords1 to StopWords7, so every
						// locale ends with all seven.
						switch (s)
						{
							// The Spanish branch fills all seven keys with space-separated words;
							// the other branches fill three and save the remaining four with no
							// text.
							case "Español":

								r = LocalizedText.NewItem();
								r.Locale = s;
								r.Key = "StopWords1";
								r.DisplayText = "a acuerdo adelante ademas además adrede ahi ahí ahora al alli allí alrededor antano antaño ante antes apenas aproximadamente aquel aquél aquella aquélla aquellas aquéllas aquello aquellos aquéllos aqui aquí arribaabajo asi así aun aún aunque b bajo";
								r.Save();

								r = LocalizedText.NewItem();
								r.Locale = s;
								r.Key = "StopWords2";
								r.DisplayText = "bastante bien breve c casi cerca claro como cómo con conmigo contigo contra cual cuál cuales cuáles cuando cuándo cuanta cuánta cuantas cuántas cuanto cuánto cuantos cuántos d de debajo del delante demasiado dentro deprisa desde despacio despues después";
								r.Save();

								r = LocalizedText.NewItem();
								r.Locale = s;
								r.Key = "StopWords3";
								r.DisplayText = "detras detrás dia día dias días donde dónde dos durante e el él ella ellas ellos en encima enfrente enseguida entre es esa ésa esas ésas ese ése eso esos ésos esta está ésta estado estados estan están estar estas éstas este éste esto estos éstos ex";
								r.Save();

								r = LocalizedText.NewItem();
								r.Locale = s;
								r.Key = "StopWords4";
								r.DisplayText = "excepto f final fue fuera fueron g general gran h ha habia había habla hablan hace hacia han hasta hay horas hoy i incluso informo informó j junto k l la lado las le lejos lo los luego m mal mas más mayor me medio mejor menos menudo mi mí mia mía mias";
								r.Save();

								r = LocalizedText.NewItem();
								r.Locale = s;
								r.Key = "StopWords5";
								r.DisplayText = "mías mientras mio mío mios míos mis mismo mucho muy n nada nadie ninguna no nos nosotras nosotros nuestra nuestras nuestro nuestros nueva nuevo nunca o os otra otros p pais paìs para parte pasado peor pero poco por porque pronto proximo próximo puede q";
								r.Save();

								r = LocalizedText.NewItem();
								r.Locale = s;
								r.Key = "StopWords6";
								r.DisplayText = "qeu que qué quien quién quienes quiénes quiza quizá quizas quizás  raras repente s salvo se sé segun según ser sera será si sí sido siempre sin sobre solamente solo sólo son soyos su supuesto sus suya suyas suyo t tal tambien también tampoco tarde te";
								r.Save();

								r = LocalizedText.NewItem();
								r.Locale = s;
								r.Key = "StopWords7";
								r.DisplayText = "temprano ti tiene todavia todavía todo todos tras tu tú tus tuya tuyas tuyo tuyos u un una unas uno unos usted ustedes v veces vez vosotras vosotros vuestra vuestras vuestro vuestros w x y ya yo z";
								r.Save();
								break;

							case "Deutsch":
								r = LocalizedText.NewItem();
								r.Locale = s;
								r.Key = "StopWords1";
								r.DisplayText = "sie sind soll sollen sollst sollt sonst soweit sowie und unser unsere unter vom von vor wann warum was weiter weitere wenn wer werde werden werdet weshalb wie wieder wieso wir wird wirst wo woher wohin zu zum zur über";
								r.Save();

								r = LocalizedText.NewItem();
								r.Locale = s;
								r.Key = "StopWords2";
								r.DisplayText = "aber als am an auch auf aus bei bin bis bist da dadurch daher darum das daß dass dein deine dem den der des dessen deshalb die dies dieser dieses doch dort du durch ein eine einem einen einer eines er es euer eure für hatte hatten";
								r.Save();

								r = LocalizedText.NewItem();
								r.Locale = s;
								r.Key = "StopWords3";
								r.DisplayText = "hattest hattet hier hinter ich ihr ihre im in ist ja jede jedem jeden jeder jedes jener jenes jetzt kann kannst können könnt machen mein meine mit muß mußt musst müssen müßt nach nachdem nein nicht nun oder seid sein seine sich";
								r.Save();

								r = LocalizedText.NewItem();
								r.Locale = s;
								r.Key = "StopWords4";
								r.DisplayText = "";
								r.Save();

								r = LocalizedText.NewItem();
								r.Locale = s;
								r.Key = "StopWords5";
								r.DisplayText = "";
								r.Save();

								r = LocalizedText.NewItem();
								r.Locale = s;
								r.Key = "StopWords6";
								r.DisplayText = "";
								r.Save();


								r = LocalizedText.NewItem();
								r.Locale = s;
								r.Key = "StopWords7";
								r.DisplayText = "";
								r.Save();
								break;

							case "Français":
								r = LocalizedText.NewItem();
								r.Locale = s;
								r.Key = "StopWords1";
								r.DisplayText = "quelle quelles quels qui sa sans ses seulement si sien son sont sous soyez sujet su ta tandis tellement tels tes ton tous tout top tès tu valeu voie voient vont vote vous vu ça étaient état étions été ête";
								r.Save();

								r = LocalizedText.NewItem();
								r.Locale = s;
								r.Key = "StopWords2";
								r.DisplayText = "alos au aucuns aussi aute avant avec avoi bon ca ce cela ces ceux chaque ci comme comment dans des du dedans dehos depuis deux devait doit donc dos doite début elle elles en encoe essai est et eu fait faites fois";
								r.Save();

								r = LocalizedText.NewItem();
								r.Locale = s;
								r.Key = "StopWords3";
								r.DisplayText = "font foce haut hos ici il ils je juste la le les leu là ma maintenant mais mes mine moins mon mot même ni nommés note nous nouveaux ou où pa pace paole pas pesonnes peut peu pièce plupat pou pouquoi quand que quel";
								r.Save();

								r = LocalizedText.NewItem();
								r.Locale = s;
								r.Key = "StopWords4";
								r.DisplayText = "";
								r.Save();

								r = LocalizedText.NewItem();
								r.Locale = s;
								r.Key = "StopWords5";
								r.DisplayText = "";
								r.Save();

								r = LocalizedText.NewItem();
								r.Locale = s;
								r.Key = "StopWords6";
								r.DisplayText = "";
								r.Save();

								r = LocalizedText.NewItem();
								r.Locale = s;
								r.Key = "StopWords7";
								r.DisplayText = "";
								r.Save();
								break;

							default:
								r = LocalizedText.NewItem();
								r.Locale = s;
								r.Key = "StopWords1";
								r.DisplayText = "do said his both could with take like still much they been will her your how through were other or there never is here where then my must as when him them most re which if he had at";
								r.Save();

								r = LocalizedText.NewItem();
								r.Locale = s;
								r.Key = "StopWords2";
								r.DisplayText = "want many so to the be else did than that of only being got about you their our on this too has any might can before are way now since we should another also into me it by after and in";
								r.Save();

								r = LocalizedText.NewItem();
								r.Locale = s;
								r.Key = "StopWords3";
								r.DisplayText = "would some what such make come while its use those see out who ll but get have same up well because between for all each does came just from was an these himself very under over more";
								r.Save();

								r = LocalizedText.NewItem();
								r.Locale = s;
								r.Key = "StopWords4";
								r.DisplayText = "";
								r.Save();

								r = LocalizedText.NewItem();
								r.Locale = s;
								r.Key = "StopWords5";
								r.DisplayText = "";
								r.Save();

								r = LocalizedText.NewItem();
								r.Locale = s;
								r.Key = "StopWords6";
								r.DisplayText = "";
								r.Save();


								r = LocalizedText.NewItem();
								r.Locale = s;
								r.Key = "StopWords7";
								r.DisplayText = "";
								r.Save();
								break;

						}

					}
				}




				if (iStart < 85)
				{
					//Client service request closed status
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "ClientServiceRequestStatus.Closed";
						r.DisplayText = "Closed";
						r.Save();

					}
				}


				if (iStart < 86)
				{
					//ClientSR requested by
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "ClientServiceRequest.Label.RequestedBy";
						r.DisplayText = "Requested by";
						r.Save();

					}
				}

				if (iStart < 87)
				{
					//Help system external tools cmd added
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UI.Command.ExternalTools";
						r.DisplayText = "External tools";
						r.Save();

					}
				}

				if (iStart < 88)
				{
					//Lite edition database check
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Error.Lite.Database";
						r.DisplayText = "Error: GarroNex Lite can only be used with a standalone FireBird database.";
						r.Save();

					}
				}


				if (iStart < 89)
				{
					//Encryption model
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Global.Label.SMTPEncryption";
						r.DisplayText = "SMTP Encryption";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Global.Label.SMTPEncryption.Description";
						r.DisplayText = "Encryption method to use with SMTP server. Valid values are 'TLS', 'SSL' or empty for no encryption.";
						r.Save();
					}
				}

				if (iStart < 91)
				{
					//User timezone override
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "User.Label.TimeZoneOffset";
						r.DisplayText = "Override timezone";
						r.Save();

					}
				}

				if (iStart < 93)
				{
					//Client notification identifyllin
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "User.Label.Event.QuickNotification";
						r.DisplayText = "Quick Notification";
						r.Save();

					}
				}

				if (iStart < 99)
				{
					//SMTP retry
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Global.Label.SMTPRetry";
						r.DisplayText = "SMTP Retry deliveries";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Global.Label.SMTPRetry.Description";
						r.DisplayText = "Don't remove SMTP / SMS notifications if unable to connect to SMTP server; retry them again on next notification processing until delivered.";
						r.Save();
					}
				}

				if (iStart < 101)
				{
					//Workorder item unit
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "O.WorkorderItemUnit";
						r.DisplayText = "Workorder item unit";
						r.Save();
					}
				}

				if (iStart < 104)
				{
					//Signature texts
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Global.Label.SignatureTitle";
						r.DisplayText = "Signature title";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Global.Label.SignatureTitle.Description";
						r.DisplayText = "Text displayed as title above signature area";
						r.Save();


						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Global.Label.SignatureHeader";
						r.DisplayText = "Signature header";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Global.Label.SignatureHeader.Description";
						r.DisplayText = "Text displayed as header above signature box";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Global.Label.SignatureFooter";
						r.DisplayText = "Signature footer";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Global.Label.SignatureFooter.Description";
						r.DisplayText = "Text displayed as footer below signature box";
						r.Save();
					}
				}



				if (iStart < 105)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UI.Go.Inventory.PartInventoryAdjustmentsDetailed";
						r.DisplayText = "Items";
						r.Save();
					}
				}




				if (iStart < 107)
				{
					//Sort format additions
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UnitNameDisplayFormats.Label.VendorModelModelNumberSerial";
						r.DisplayText = "Vendor, model name, model number, serial number";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "ScheduleableUserNameDisplayFormats.Label.RegionLastFirst";
						r.DisplayText = "Region - Last, First";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "ScheduleableUserNameDisplayFormats.Label.FirstLastRegion";
						r.DisplayText = "First Last - Region";
						r.Save();


						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "ScheduleableUserNameDisplayFormats.Label.RegionFirstLast";
						r.DisplayText = "Region - First Last";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "ScheduleableUserNameDisplayFormats.Label.LastFirstRegion";
						r.DisplayText = "Last, First - Region";
						r.Save();
					}
				}



				if (iStart < 109)
				{
					//Schedule user non today default start time
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Global.Label.SchedUserNonTodayStartTime";
						r.DisplayText = "Scheduled default time";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Global.Label.SchedUserNonTodayStartTime.Description";
						r.DisplayText = "Scheduled user default time for new records when choosing start date other than today.";
						r.Save();

					}
				}

				if (iStart < 110)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Global.Label.MainGridAutoRefresh";
						r.DisplayText = "Auto-refresh main grids";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Global.Label.MainGridAutoRefresh.Description";
						r.DisplayText = "Refresh main grid lists automatically every 5 minutes.";
						r.Save();

					}
				}


				if (iStart < 111)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Workorder.Label.Sign";
						r.DisplayText = "Sign";
						r.Save();

					}
				}


				if (iStart < 112)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "WorkorderQuoteStatusTypes.Label.New";
						r.DisplayText = "New";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "WorkorderQuoteStatusTypes.Label.NotAwarded2";
						r.DisplayText = "Beyond economical repair";
						r.Save();



					}
				}



				if (iStart < 113)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "WorkorderItemScheduledUser.Label.Warn.OutOfRegion";
						r.DisplayText = "Warning: User is not in client's region - won't see this item.";
						r.Save();

					}
				}



				if (iStart < 116)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Region.Label.QuoteStatusChanged";
						r.DisplayText = "Quote status changed";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Region.Label.AttachQuote";
						r.DisplayText = "Attach quote report";
						r.Save();

					}
				}


				if (iStart < 117)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Workorder.Label.Event.QuoteUpdated";
						r.DisplayText = "Quote - created / updated";
						r.Save();

					}
				}


				if (iStart < 119)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Dashboard.Label.Dashboard";
						r.DisplayText = "Dashboard";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Common.Label.More";
						r.DisplayText = "More...";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Dashboard.Label.Overdue";
						r.DisplayText = "Overdue";
						r.Save();


						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Dashboard.Label.Scheduled";
						r.DisplayText = "Scheduled";
						r.Save();


					}
				}

				if (iStart < 121)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Dashboard.Label.Reminders";
						r.DisplayText = "Reminders";
						r.Save();

					}
				}

				if (iStart < 122)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Dashboard.Label.NotAssigned";
						r.DisplayText = "Not assigned";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Dashboard.Label.Next";
						r.DisplayText = "Next";
						r.Save();

					}
				}

				if (iStart < 123)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UI.Label.DateRange.ThisYear";
						r.DisplayText = "Year - Current";
						r.Save();
					}
				}


				if (iStart < 124)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UI.Label.ShowAll";
						r.DisplayText = "Show all...";
						r.Save();
					}
				}


				if (iStart < 125)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Locale.Label.CustomizeText";
						r.DisplayText = "Customize text";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Locale.Label.WarnLocaleLocked";
						// The \" escapes put literal quotation marks around the locale name, and
						// each \r\n starts a new line, giving a three-line message.
						r.DisplayText = "Your user account is using the \"English\" locale text.\r\nThis locale is read only and can not be edited.\r\nPlease change your locale in your user settings to any other value than \"English\" to proceed.";
						r.Save();
					}
				}



				if (iStart < 126)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "WorkorderService.Label.Age";
						r.DisplayText = "Age";
						r.Save();
					}
				}



				if (iStart < 127)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "PartDisplayFormats.Label.NameNumberManufacturer";
						r.DisplayText = "Name - number - manufacturer";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "PartDisplayFormats.Label.NameCategoryNumberManufacturer";
						r.DisplayText = "Name - category - number - manufacturer";
						r.Save();

					}
				}


				if (iStart < 128)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UI.Label.DateRange.Past";
						r.DisplayText = "Past";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UI.Label.DateRange.Future";
						r.DisplayText = "Future";
						r.Save();


						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UI.Label.DateRange.LastYear";
						r.DisplayText = "Year - Last";
						r.Save();


						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UI.Label.DateRange.InTheLastThreeMonths";
						r.DisplayText = "In the last 3 months";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UI.Label.DateRange.InTheLastSixMonths";
						r.DisplayText = "In the last 6 months";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UI.Label.DateRange.InTheLastYear";
						r.DisplayText = "In the last year";
						r.Save();

					}
				}



				if (iStart < 130)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UnitNameDisplayFormats.Label.SerialDescription";
						r.DisplayText = "Serial number, description";
						r.Save();

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "UnitNameDisplayFormats.Label.VendorSerialDescription";
						r.DisplayText = "Vendor, serial number, description";
						r.Save();

					}
				}


				if (iStart < 132)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "ScheduleMarker.Label.Completed";
						r.DisplayText = "Completed";
						r.Save();

					}
				}


				if (iStart < 133)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "ScheduleMarker.Label.List";
						r.DisplayText = "Schedule markers";
						r.Save();

					}
				}

				if (iStart < 134)
				{
					foreach (LocaleList.LocaleListInfo l in LocaleList.GetList())
					{
						string s = l.Locale;
						LocalizedText r;

						r = LocalizedText.NewItem();
						r.Locale = s;
						r.Key = "Workorder.Label.TemplateFreshPrice";
						r.DisplayText = "Use current Part prices on generated order";
						r.Save();

					}
				}


				// Converts old contact rows into the flat columns added at 48. Contacts are read
				// per owner type, ordered by owner ID, so all contacts of one owner arrive
				// together; on an owner change the previous owner is saved and the next loaded
				// with ContactNotes cleared. The primary contact fills Contact, the five phones
				// and Email, and every contact is appended as a text block to ContactNotes.
				if (iStart < 49)
				{
					//code to upgrade contacts system
					//Go through all contacts in old contact subsystem
					//find primary and use it to populate fields and
					//add all contacts to the contact notes

					SafeDataReader dr = null;
					xContacts cont = null;
					Client cl = null;
					Vendor ve = null;
					HeadOffice ho = null;

					// Holds the owner of the previous contact; comparing each contact against it
					// finds the boundary between owners in the ordered list.
					Guid oldGuid = Guid.Empty;


					//build titles
					ContactTitles titles;
					// Loaded once and shared by all three owner types to turn a contact's title ID
					// into text.
					titles = ContactTitles.GetItems();

					xContactPhone p = null;

					//build in admin user locale
					System.Text.StringBuilder sb = new System.Text.StringBuilder();
					// The five phone-type labels are looked up once in the admin user's locale and
					// reused as prefixes in every owner's notes, whichever locale that owner's
					// users have.
					string tran = "ContactPhone.Label.ContactPhoneType.Business";
					string trfa = "ContactPhone.Label.ContactPhoneType.Fax";
					string trho = "ContactPhone.Label.ContactPhoneType.Home";
					string trmo = "ContactPhone.Label.ContactPhoneType.Mobile";
					string trpa = "ContactPhone.Label.ContactPhoneType.Pager";

					string usr = User.AdminUserLocale;
					tran = LocalizedTextTable.GetLocalizedTextDirect(tran, usr);
					trfa = LocalizedTextTable.GetLocalizedTextDirect(trfa, usr);
					trho = LocalizedTextTable.GetLocalizedTextDirect(trho, usr);
					trmo = LocalizedTextTable.GetLocalizedTextDirect(trmo, usr);
					trpa = LocalizedTextTable.GetLocalizedTextDirect(trpa, usr);

					//do clients
					dr = DBUtil.GetReaderFromSQLString("SELECT aContact.* FROM aContact WHERE aRootObjectType=3 ORDER BY AROOTOBJECTID");
					// The collection is built from the reader and the reader is closed before the
					// loop, so the loop works from the collection alone.
					cont = xContacts.GetItems(dr, RootObjectTypes.Client);
					if (dr != null)
						dr.Close();

					foreach (xContact con in cont)
					{
						// A change of RootObjectID marks a new owner: the previous client is saved
						// first, then the new one is loaded. With owners A, A, B, client A is
						// saved when the first B contact arrives, and B is saved after the loop
						// ends.
						if (con.RootObjectID != oldGuid)
						{
							oldGuid = con.RootObjectID;
							if (cl != null)
								cl.Save();
							try
							{
								// A client that cannot be loaded leaves cl null; oldGuid already
								// holds its ID, so its remaining contacts take the cl == null path
								// below and are skipped, and the next owner change finds nothing
								// to save.
								cl = Client.GetItemNoMRU(con.RootObjectID);
							}
							catch { cl = null; continue; }
							// Clears the notes once per owner so the appends below rebuild them
							// from this owner's contacts alone.
							cl.ContactNotes = "";
						}

						//skip contacts of a client that could not be retrieved
						if (cl == null)
							continue;


						if (con.PrimaryContact)
						{
							//build contact name
							sb.Append(titles.TitleFromID(con.ContactTitleID));
							sb.Append(AyaBizUtils.SS("", con.FirstName, " "));
							sb.Append(AyaBizUtils.SS("", con.LastName, " "));

							// sb is shared with the notes text built below, so it is emptied right
							// after each use; setting Length to 0 clears the builder without
							// allocating a new one.
							cl.Contact = sb.ToString();
							sb.Length = 0;

							//extract phone numbers

							p = con.Phones[ContactPhoneTypes.Business];
							// A missing phone of a given type leaves the matching column as it was
							// rather than clearing it.
							if (p != null)
								cl.Phone1 = p.NumberOnlyFullPhoneRecord;

							p = con.Phones[ContactPhoneTypes.Fax];
							if (p != null)
								cl.Phone2 = p.NumberOnlyFullPhoneRecord;

							p = con.Phones[ContactPhoneTypes.Home];
							if (p != null)
								cl.Phone3 = p.NumberOnlyFullPhoneRecord;

							p = con.Phones[ContactPhoneTypes.Mobile];
							if (p != null)
								cl.Phone4 = p.NumberOnlyFullPhoneRecord;

							p = con.Phones[ContactPhoneTypes.Pager];
							if (p != null)
								cl.Phone5 = p.NumberOnlyFullPhoneRecord;

							// If two contacts of one owner are flagged primary, the later one in
							// the list wins, since each overwrites the same fields.
							cl.Email = con.EmailAddress;
						}

						//build all contact notes now
						sb.Append(titles.TitleFromID(con.ContactTitleID));
						sb.Append(AyaBizUtils.SS("", con.FirstName, " "));
						sb.Append(AyaBizUtils.SS("", con.LastName, " "));
						sb.Append(AyaBizUtils.SS("", con.JobTitle, " "));
						sb.Append(AyaBizUtils.SS("", con.Description, " "));
						sb.Append(AyaBizUtils.SS("\r\n\t", con.EmailAddress, ""));

						// Each phone starts a new tab-indented line with its translated type
						// label; a phone whose type is none of the five gets the number without a
						// label.
						foreach (xContactPhone ph in con.Phones)
						{
							sb.Append("\r\n");
							sb.Append("\t");
							switch (ph.ContactPhoneType)
							{
								case ContactPhoneTypes.Business:
									sb.Append(AyaBizUtils.SS("", tran, ": "));
									break;
								case ContactPhoneTypes.Fax:
									sb.Append(AyaBizUtils.SS("", trfa, ": "));
									break;
								case ContactPhoneTypes.Home:
									sb.Append(AyaBizUtils.SS("", trho, ": "));
									break;
								case ContactPhoneTypes.Mobile:
									sb.Append(AyaBizUtils.SS("", trmo, ": "));
									break;
								case ContactPhoneTypes.Pager:
									sb.Append(AyaBizUtils.SS("", trpa, ": "));
									break;
							}
							sb.Append(ph.NumberOnlyFullPhoneRecord);

						}
						sb.Append("\r\n");
						// Each contact adds one block ending in a line break, so an owner with
						// three contacts ends up with three blocks in list order.
						cl.ContactNotes += sb.ToString();
						sb.Length = 0;

					}//for each contact in collection

					// The last owner in the list is never followed by a boundary, so it is saved
					// here.
					if (cl != null)
						cl.Save();


					//vendors

					dr = DBUtil.GetReaderFromSQLString("SELECT aContact.* FROM aContact WHERE aRootObjectType=4 ORDER BY AROOTOBJECTID");
					// Vendors and head offices repeat the client loop with the same builder and
					// label strings; oldGuid carries over from the previous loop rather than being
					// reset.
					cont = xContacts.GetItems(dr, RootObjectTypes.Vendor);
					if (dr != null)
						dr.Close();

					foreach (xContact con in cont)
					{
						if (con.RootObjectID != oldGuid)
						{
							oldGuid = con.RootObjectID;
							if (ve != null)
								ve.Save();
							// Here the load is not wrapped in try/catch, so a vendor that cannot
							// be loaded sends its exception out of the method.
							ve = Vendor.GetItemNoMRU(con.RootObjectID);
							ve.ContactNotes = "";
						}


						if (con.PrimaryContact)
						{
							//build contact name
							sb.Append(titles.TitleFromID(con.ContactTitleID));
							sb.Append(AyaBizUtils.SS("", con.FirstName, " "));
							sb.Append(AyaBizUtils.SS("", con.LastName, " "));

							ve.Contact = sb.ToString();
							sb.Length = 0;

							//extract phone numbers

							p = con.Phones[ContactPhoneTypes.Business];
							if (p != null)
								ve.Phone1 = p.NumberOnlyFullPhoneRecord;

							p = con.Phones[ContactPhoneTypes.Fax];
							if (p != null)
								ve.Phone2 = p.NumberOnlyFullPhoneRecord;

							p = con.Phones[ContactPhoneTypes.Home];
							if (p != null)
								ve.Phone3 = p.NumberOnlyFullPhoneRecord;

							p = con.Phones[ContactPhoneTypes.Mobile];
							if (p != null)
								ve.Phone4 = p.NumberOnlyFullPhoneRecord;

							p = con.Phones[ContactPhoneTypes.Pager];
							if (p != null)
								ve.Phone5 = p.NumberOnlyFullPhoneRecord;

							ve.Email = con.EmailAddress;
						}

						//build all contact notes now
						sb.Append(titles.TitleFromID(con.ContactTitleID));
						sb.Append(AyaBizUtils.SS("", con.FirstName, " "));
						sb.Append(AyaBizUtils.SS("", con.LastName, " "));
						sb.Append(AyaBizUtils.SS("", con.JobTitle, " "));
						sb.Append(AyaBizUtils.SS("", con.Description, " "));
						sb.Append(AyaBizUtils.SS("\r\n\t", con.EmailAddress, ""));

						foreach (xContactPhone ph in con.Phones)
						{
							sb.Append("\r\n");
							sb.Append("\t");
							switch (ph.ContactPhoneType)
							{
								case ContactPhoneTypes.Business:
									sb.Append(AyaBizUtils.SS("", tran, ": "));
									break;
								case ContactPhoneTypes.Fax:
									sb.Append(AyaBizUtils.SS("", trfa, ": "));
									break;
								case ContactPhoneTypes.Home:
									sb.Append(AyaBizUtils.SS("", trho, ": "));
									break;
								case ContactPhoneTypes.Mobile:
									sb.Append(AyaBizUtils.SS("", trmo, ": "));
									break;
								case ContactPhoneTypes.Pager:
									sb.Append(AyaBizUtils.SS("", trpa, ": "));
									break;
							}
							sb.Append(ph.NumberOnlyFullPhoneRecord);

						}
						sb.Append("\r\n");
						ve.ContactNotes += sb.ToString();
						sb.Length = 0;

					}//for each contact in collection

					if (ve != null)
						ve.Save();


					//head offices

					dr = DBUtil.GetReaderFromSQLString("SELECT aContact.* FROM aContact WHERE aRootObjectType=5 ORDER BY AROOTOBJECTID");
					cont = xContacts.GetItems(dr, RootObjectTypes.HeadOffice);
					if (dr != null)
						dr.Close();

					foreach (xContact con in cont)
					{
						if (con.RootObjectID != oldGuid)
						{
							oldGuid = con.RootObjectID;
							if (ho != null)
								ho.Save();
							ho = HeadOffice.GetItemNoMRU(con.RootObjectID);
							ho.ContactNotes = "";
						}


						if (con.PrimaryContact)
						{
							//build contact name
							sb.Append(titles.TitleFromID(con.ContactTitleID));
							sb.Append(AyaBizUtils.SS("", con.FirstName, " "));
							sb.Append(AyaBizUtils.SS("", con.LastName, " "));

							ho.Contact = sb.ToString();
							sb.Length = 0;

							//extract phone numbers
							p = con.Phones[ContactPhoneTypes.Business];
							if (p != null)
								ho.Phone1 = p.NumberOnlyFullPhoneRecord;

							p = con.Phones[ContactPhoneTypes.Fax];
							if (p != null)
								ho.Phone2 = p.NumberOnlyFullPhoneRecord;

							p = con.Phones[ContactPhoneTypes.Home];
							if (p != null)
								ho.Phone3 = p.NumberOnlyFullPhoneRecord;

							p = con.Phones[ContactPhoneTypes.Mobile];
							if (p != null)
								ho.Phone4 = p.NumberOnlyFullPhoneRecord;

							p = con.Phones[ContactPhoneTypes.Pager];
							if (p != null)
								ho.Phone5 = p.NumberOnlyFullPhoneRecord;

							ho.Email = con.EmailAddress;
						}

						//build all contact notes now
						sb.Append(titles.TitleFromID(con.ContactTitleID));
						sb.Append(AyaBizUtils.SS("", con.FirstName, " "));
						sb.Append(AyaBizUtils.SS("", con.LastName, " "));
						sb.Append(AyaBizUtils.SS("", con.JobTitle, " "));
						sb.Append(AyaBizUtils.SS("", con.Description, " "));
						sb.Append(AyaBizUtils.SS("\r\n\t", con.EmailAddress, ""));

						foreach (xContactPhone ph in con.Phones)
						{
							sb.Append("\r\n");
							sb.Append("\t");
							switch (ph.ContactPhoneType)
							{
								case ContactPhoneTypes.Business:
									sb.Append(AyaBizUtils.SS("", tran, ": "));
									break;
								case ContactPhoneTypes.Fax:
									sb.Append(AyaBizUtils.SS("", trfa, ": "));
									break;
								case ContactPhoneTypes.Home:
									sb.Append(AyaBizUtils.SS("", trho, ": "));
									break;
								case ContactPhoneTypes.Mobile:
									sb.Append(AyaBizUtils.SS("", trmo, ": "));
									break;
								case ContactPhoneTypes.Pager:
									sb.Append(AyaBizUtils.SS("", trpa, ": "));
									break;
							}
							sb.Append(ph.NumberOnlyFullPhoneRecord);

						}
						sb.Append("\r\n");
						ho.ContactNotes += sb.ToString();
						sb.Length = 0;

					}//for each contact in collection

					if (ho != null)
						ho.Save();

				}


				// For every client in the pick list, one with a contract and no expiry gets a
				// fixed far-future expiry and is saved; the client's head office, if it has one,
				// is checked the same way.
				if (iStart < 60)
				{
					//Give contracts without an expiry date a far future one
					DateTime dtNoExpiry = new DateTime(2100, 1, 1);
					foreach (ClientPickList.ClientPickListInfo cpi in ClientPickList.GetList())
					{
						Client cli = Client.GetItem(cpi.ID);
						// ContractExpires holding DBNull is the test used here; a client without a
						// contract, or with an expiry already set, is left alone and not saved.
						if (cli.ContractID != Guid.Empty && cli.ContractExpires is DBNull)
						{
							cli.ContractExpires = dtNoExpiry;
							cli.Save();
						}

						// A head office shared by several clients is loaded once per client, but
						// after the first save its expiry is no longer DBNull, so later clients do
						// not save it again.
						if (cli.HeadOfficeID != Guid.Empty)
						{
							HeadOffice hof = HeadOffice.GetItem(cli.HeadOfficeID);
							if (hof.ContractID != Guid.Empty && hof.ContractExpires is DBNull)
							{
								hof.ContractExpires = dtNoExpiry;
								hof.Save();
							}
						}
					}
				}


				if (iStart < 115)
				{
					//Populate AREGIONNOTIFYSTAT from regions which have status notification on
					//No WO report ID was previously availble so restate as blank guid
					foreach (RegionList.RegionListInfo rl in RegionList.GetList(""))
					{
						// Each region is loaded through the value of LT_Region_Label_Name on its
						// list entry.
						Region rt = Region.GetItem(rl.LT_Region_Label_Name.Value);
						// Only regions whose NotifyWOStatusID differs from Guid.Empty get an item,
						// and each gets exactly one, copying the status ID, the message and the
						// on/off flag, with WoReportID set to Guid.Empty; the region is then saved
						// together with its new child.
						if (rt.NotifyWOStatusID != Guid.Empty)
						{
							RegionWoStatusNotifyItem rwsni = rt.WoStatusNotifyItems.Add(rt);
							rwsni.NotifyWOStatusID = rt.NotifyWOStatusID;
							rwsni.NotifyWOStatMSG = rt.NotifyWOStatMSG;
							rwsni.Active = rt.NotifyWOStatus;
							rwsni.WoReportID = Guid.Empty;
							rt.Save();
						}
					}
				}


				if (iStart < 118)
				{
					//Re-compute unit label caches in case of change to old/new magic storage prefix
					foreach (UnitPickList.UnitPickListInfo it in UnitPickList.GetListOfAll())
					{
						// Every unit is loaded, but only those with at least one non-blank text
						// field are written; IsNullOrWhiteSpace treats null, empty and all-space
						// values alike as blank.
						Unit u = Unit.GetItem(it.ID);
						//do a dummy write to recompute detail text
						if (!string.IsNullOrWhiteSpace(u.Text1) || !string.IsNullOrWhiteSpace(u.Text2) || !string.IsNullOrWhiteSpace(u.Text3) || !string.IsNullOrWhiteSpace(u.Text4))
						{
							string s = u.Text1;
							// Writing "." and then the saved value runs the Text1 setter twice,
							// each time with a real change, while Text1 ends as it began: a unit
							// whose Text1 is A7 goes A7, ".", A7.
							u.Text1 = ".";
							u.Text1 = s;

							// The unit is saved only when IsSavable reports true after those
							// writes.
							if (u.IsSavable)
								u.Save();
						}

					}
				}


				//recompute statistics since the database will look totally different
				//after the schema changes and reindexing
				DBManager.FireBirdRecomputeStatistics();


				// Reached only after every pass above and the statistics call, which runs for any
				// database type, finish without an exception.
				AyaBizUtils._SchemaUpdating = false;

			}

			#endregion
		}

		#endregion
	}


}
