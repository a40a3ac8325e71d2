-- The board database that the Workstation makes and hands to this program on its command line,
-- in its plainest form: the tables and columns, in order, that WorkstationDB and SOLRAZOFile read
-- and write. Values are written by position; column 0 of each table is its key.
CREATE TABLE Boards (BoardId INTEGER PRIMARY KEY, Name TEXT, Revision TEXT, Customer TEXT, Notes TEXT,
  SizeX REAL, SizeY REAL, UnitOfMeasure TEXT);

CREATE TABLE BoardCCFiles (FileId INTEGER PRIMARY KEY, BoardId INTEGER, FileData BLOB);

CREATE TABLE Sequences (SeqId INTEGER PRIMARY KEY, PanelGroupId INTEGER, Name TEXT, Type TEXT, Slot TEXT,
  PanelSide TEXT, CoordinateRelative BOOLEAN, ReferenceBoard TEXT, LimitReferenceBoard BOOLEAN,
  BoardToleranceEnable BOOLEAN, BoardTolerance TEXT, ToleranceSaveMode TEXT, OrderedForBenching BOOLEAN,
  JumpLine INTEGER, JumpDistance INTEGER, SpaceRange INTEGER, RangeDensity INTEGER, EnableRanges BOOLEAN,
  OrderNumber INTEGER, ParallelTryNewBoard BOOLEAN, ParallelTryNewSequenceAlignment BOOLEAN,
  ParallelRetryAlignmentToleranceLimit BOOLEAN, ParallelRetryBoardToleranceLimit BOOLEAN,
  UseFirstNetPadStart BOOLEAN, UseSecondProber BOOLEAN);

CREATE TABLE SequenceInstructions (InstId INTEGER PRIMARY KEY, SeqId INTEGER, Instructions BLOB);

CREATE TABLE SequenceAlignments (AlignId INTEGER PRIMARY KEY, SeqId INTEGER, Name TEXT, X REAL, Y REAL);

CREATE TABLE Components (CompNetId INTEGER PRIMARY KEY, SeqId INTEGER, Name TEXT, Type TEXT,
  Replacement TEXT, Description TEXT, ProbeMode TEXT, PartNumber TEXT, Package TEXT, Guard TEXT,
  NumberOfPins INTEGER, TestMethod TEXT, FailAction TEXT, ProbeTolerance TEXT, Option1 BOOLEAN,
  Option2 BOOLEAN, Value TEXT, PTol TEXT, NTol TEXT, Setting1 INTEGER, Setting2 INTEGER, X REAL, Y REAL,
  Z REAL, OrderNumber INTEGER, Kind TEXT, TopNode TEXT, BottomNode TEXT, Skip BOOLEAN, Note1 TEXT,
  Note2 TEXT, Note3 TEXT, Enabled BOOLEAN);

CREATE TABLE Pins (PinId INTEGER PRIMARY KEY, CompNetId INTEGER, NetName TEXT, PinNumber INTEGER,
  PinName TEXT, Defect TEXT, Enable BOOLEAN, Queue BOOLEAN, Test BOOLEAN, Polarity TEXT, Power TEXT,
  Threshold TEXT, ReportLetter TEXT, OrderNumber INTEGER, PinFunctionCode INTEGER, X REAL, Y REAL, Z REAL,
  X2 REAL, Y2 REAL, Z2 REAL, Height REAL, ComPort INTEGER, AllowProbe BOOLEAN, OpenDetect BOOLEAN,
  History BOOLEAN, BoardPowerLimit BOOLEAN, AccessSurface TEXT, NetPotential TEXT, PinFunction TEXT,
  PinDirection TEXT, XSize REAL, YSize REAL, PadShape TEXT, Technology TEXT, DrillSize TEXT);

CREATE TABLE Ranges (RangeId INTEGER PRIMARY KEY, PinId INTEGER, DefaultColumn INTEGER, Enabled BOOLEAN,
  MinRange TEXT, Nominal TEXT, MaxRange TEXT, Short BOOLEAN, Capacitance INTEGER, Candidate INTEGER,
  Farads INTEGER, Henrys INTEGER, SeriesPosition INTEGER, MinCapacitance INTEGER, ShortPercent INTEGER,
  LongPercent INTEGER, Method TEXT, Tracker1 BOOLEAN, Tracker1a BOOLEAN, Tracker1b BOOLEAN, Tracker1c BOOLEAN,
  Tracker2 BOOLEAN, Tracker2a BOOLEAN, Tracker2b BOOLEAN, Tracker2c BOOLEAN, Tracker3 BOOLEAN,
  Tracker3a BOOLEAN, Tracker3b BOOLEAN, Tracker3c BOOLEAN, Tracker4 BOOLEAN, Tracker4a BOOLEAN,
  Tracker4b BOOLEAN, Tracker4c BOOLEAN, Note1 TEXT, Note2 TEXT, DelayPower TEXT, EnableCapacitance BOOLEAN,
  SeriesPercentage INTEGER, Kelvin INTEGER, LawnMower INTEGER, TwoWireTestPoint INTEGER,
  ConnectorPin INTEGER, GuardExtended INTEGER, Guarded BOOLEAN, Note3 TEXT, Status TEXT);
