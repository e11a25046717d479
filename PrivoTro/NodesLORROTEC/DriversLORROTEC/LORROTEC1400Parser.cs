/*
 * Reassembles ASCII text arriving in chunks from a LORROTEC 1400 stream, cuts out each block that
 * starts with "-->" and ends at the next "-->" or "<--", and reads the block's lines by position
 * into DataAcquisition variables. Text left after the last complete block stays in a buffer and is
 * searched again on the next call, so blocks may arrive split across calls. Each parsed block can
 * also be appended as one tab-separated row to an export file chosen through ExportFileName.
 * Appending data and swapping the export file both hold the write side of one lock. Variable
 * handles are looked up once, when the first block is parsed.
 */
using System;
using System.Linq;
using System.Text;
using System.IO;
using Peldedor.Adranon.ValueTypes;


    namespace PrivoTro.NodesLORROTEC.DriversLORROTEC
    {
        internal class LORROTEC1400Parser : IDisposable
        {
            #region **************** Enums ***********************************
            enum LORROTEC1400Fields : int
            {
                Station, Fuel, Units, NOx, Date, Time, samples, Timeofsamples,
                RoomTemperature, O2, HC, CO, SO2, NO2, NO, Draft, GasTemperature,
                CO2, Losses, ExcessAir, Eta
            }

            #endregion

            #region **************** Constants *******************************

            /// <summary>
            /// _START opens a block; a block closes at the next _START or _STOP, whichever comes
            /// first.
            /// </summary>
            const string _START = "-->";
            const string _STOP = "<--";
            const string _CRLF = "\r\n";
            const string _TAB = "\t";

            #endregion

            #region **************** Private Data ****************************

            /// <summary>
            /// Holds text carried over between calls to AppendData1400. Each time a block is cut
            /// out, the buffer is replaced rather than trimmed.
            /// </summary>
            StringBuilder _stream = new StringBuilder();
            string[] _startStopSeparators = new string[] { _START, _STOP };
            string[] _crlfSeparators = new string[] { _CRLF };
            /// <summary>
            /// Each incoming byte is decoded as one ASCII character before the markers are searched
            /// for.
            /// </summary>
            System.Text.ASCIIEncoding _encoding = new System.Text.ASCIIEncoding();

            CALRAVEL.Nodes.Vars.Vars _vars; //DataAcquisition node data vars.

            /// <summary>
            /// Holds the previous block's time after any adjustment. It starts at construction
            /// time, so the first block is compared against that moment.
            /// </summary>
            DateTime _lastdate = DateTime.Now;
            double _lastInterval = 1;
            /// <summary>
            /// Set by InitVars, so the variable handles are resolved only on the first parsed
            /// block.
            /// </summary>
            bool _initVars;

            //A bunch of iVarToDriver's for the DataAcquisition vars. These
            //acquire the fields of the LORROTEC1400 stream into various
            //DataAcquisition variables.
            CALRAVEL.Nodes.Vars.Internal.iVarToDriver _varFuel;
            CALRAVEL.Nodes.Vars.Internal.iVarToDriver _varUnits;
            CALRAVEL.Nodes.Vars.Internal.iVarToDriver _varNox;
            CALRAVEL.Nodes.Vars.Internal.iVarToDriver _varRoomTemp;
            CALRAVEL.Nodes.Vars.Internal.iVarToDriver _varO2;
            CALRAVEL.Nodes.Vars.Internal.iVarToDriver _varCO;
            CALRAVEL.Nodes.Vars.Internal.iVarToDriver _varNO;
            CALRAVEL.Nodes.Vars.Internal.iVarToDriver _varDraft;
            CALRAVEL.Nodes.Vars.Internal.iVarToDriver _varGasTemp;
            CALRAVEL.Nodes.Vars.Internal.iVarToDriver _varCO2;
            CALRAVEL.Nodes.Vars.Internal.iVarToDriver _varLosses;
            CALRAVEL.Nodes.Vars.Internal.iVarToDriver _varExcessAir;
            CALRAVEL.Nodes.Vars.Internal.iVarToDriver _varEta;

            /// <summary>
            /// Null while export is off. It is written only while the write lock is held, except in
            /// Dispose.
            /// </summary>
            StreamWriter _sw;
            string _exportFileName = string.Empty;

            /// <summary>
            /// AppendData1400 and the ExportFileName setter both take the write side, so a block is
            /// never logged while the writer is being replaced.
            /// </summary>
            Peldedor.Calcara.Threading.ResourceLocks.OneManyResourceLock _oLock =
               new Peldedor.Calcara.Threading.ResourceLocks.OneManyResourceLock();

            #endregion


            #region **************** Construction ****************************

            public LORROTEC1400Parser(CALRAVEL.Nodes.Vars.Vars vars)
            {
               _vars = vars;
            }

            #endregion

            #region **************** Properties ******************************

            public string ExportFileName
            {
               get => _exportFileName;
               set
               {
                  // The old writer is always closed and dropped first, so a name that cannot be
                  // opened leaves logging off. A blank or whitespace-only name turns logging off,
                  // and a null value throws in Trim.
                  using (_oLock.WaitToWrite())
                  {
                     if (_sw != null)
                        _sw.Close();
                     _sw = null;

                     string name = value.Trim();
                     if (name.Length == 0)
                     {
                        _exportFileName = String.Empty;
                        _sw = null;
                        return;
                     }

                     // Open the new file to write.
                     _sw = new StreamWriter(name, true);
                     _sw.WriteLine("Date Time" + _TAB + "Fuel" + _TAB + "Units" + _TAB + "NOx" + _TAB + "Room Temp" + _TAB +
                        "O2" + _TAB + "CO" + _TAB + "NO" + _TAB + "Draft" + _TAB + "Gas Temp" + _TAB + "CO2" + _TAB +
                        "Losses" + _TAB + "Excess Air" + _TAB + "Eta");
                     _exportFileName = name;
                  }
               }
            }
            #endregion

            #region **************** Methods *********************************

            /// <summary>
            /// Accepts chunks of any size; a block is parsed once its closing marker has arrived. A
            /// null array throws on Length.
            /// </summary>
            public void AppendData1400(byte[] stream)
            {
               using (_oLock.WaitToWrite())
               {
                  // An empty chunk returns before the buffer is touched.
                  if (stream.Length == 0) return;

                  //Add to our end stream.
                  string endStream = _stream.Append(_encoding.GetString(stream)).ToString();

                  //Start parsing streams to detect our LORROTEC stream. The stream begins when we receive "-->" and
                  //ends when we receive another "-->" or a "<--".

                  int startIndex = -1, stopIndex, startByte = -1, stopByte;

                  // Trace with buffer "x-->A\r\nB<--y-->C". The first pass finds a start at 1, and
                  // "<--" comes before the next "-->", so "A\r\nB" is parsed and the buffer
                  // becomes "<--y-->C". The second pass finds the "-->" before "C" with no closer
                  // after it, so it breaks, and "C" waits for more data.
                  while (true)
                  {
                     // startIndex begins at -1, so the first search starts at 0. Later passes
                     // search from one past the previous start, still in the same endStream
                     // string.
                     startIndex = endStream.IndexOf(_START, startIndex + 1);

                     if (startIndex <= -1) break;

                     stopIndex = endStream.IndexOf(_START, startIndex + 1);
                     int altStopIndex = endStream.IndexOf(_STOP, startIndex + 1);

                     //Check which stop index is applicable. _START or _STOP.
                     if (stopIndex > startIndex)
                     {
                        // Both kinds of marker follow the start, so the earlier of the two ends
                        // the block.
                        if (altStopIndex > startIndex && altStopIndex < stopIndex)
                        {
                           startByte = startIndex + _START.Length;
                           stopByte = altStopIndex;
                        }
                        else
                        {
                           startByte = startIndex + _START.Length;
                           stopByte = stopIndex;
                        }
                     }
                     else if (altStopIndex > startIndex)
                     {
                        // Only "<--" follows the start. When neither marker follows, the loop
                        // stops and the open block stays buffered for the next call.
                        startByte = startIndex + _START.Length;
                        stopByte = altStopIndex;
                     }
                     else break;

                     // The buffer keeps everything from the stop mark on, so a closing "-->" is
                     // found again as the start of the next block. It is cut before the block is
                     // parsed, so a block that fails to parse is not parsed again on the next call.
                     _stream = new StringBuilder(endStream.SubstringEx(stopByte, endStream.Length));
                     CreateBlock(endStream.SubstringEx(startByte, stopByte));
                  }
               }
            }

            /// <summary>
            /// Runs only from AppendData1400, inside the write lock. It sets the variables, then
            /// writes one export row if a writer is open. An exception partway through leaves the
            /// earlier variables set and writes no row.
            /// </summary>
            private void CreateBlock(string endsStream)
            {
               if (!_initVars) InitVars();

               // Empty lines are dropped, so a blank line inside a block moves every later field
               // up one position.
               string[] streamFields = endsStream.Split(_crlfSeparators, StringSplitOptions.RemoveEmptyEntries);
               StringBuilder sb = new StringBuilder();

               string field;
               double losses = 0;

               const int ofuel = (int)LORROTEC1400Fields.Fuel;
               const int ounits = (int)LORROTEC1400Fields.Units;
               const int onox = (int)LORROTEC1400Fields.NOx;
               const int odate = (int)LORROTEC1400Fields.Date;
               const int otime = (int)LORROTEC1400Fields.Time;
               const int oroomTemp = (int)LORROTEC1400Fields.RoomTemperature;
               const int oo2 = (int)LORROTEC1400Fields.O2;
               const int oco = (int)LORROTEC1400Fields.CO;
               const int ono = (int)LORROTEC1400Fields.NO;
               const int odraft = (int)LORROTEC1400Fields.Draft;
               const int ogasTemp = (int)LORROTEC1400Fields.GasTemperature;
               const int oco2 = (int)LORROTEC1400Fields.CO2;
               const int olosses = (int)LORROTEC1400Fields.Losses;
               const int oexcessAir = (int)LORROTEC1400Fields.ExcessAir;

               Console.WriteLine(endsStream);

               // Dots in the date become slashes before parsing day first. Fewer than six
               // non-empty lines, or an unparseable date, throws here before any variable is set.
               DateTime eventDateTime = DateTime.ParseExact(streamFields[odate].Trim().Replace(".", "/")
                  + " " + streamFields[otime].Trim(), new string[] { "d/M/yyyy H:mm:ss", "d/M/yyyy H:mm" }, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None);

               Console.WriteLine(eventDateTime - _lastdate);

               var ts = new TimeSpan(eventDateTime.Ticks - _lastdate.Ticks);

               // An event at or before the previous one is moved one second past its own stamp. If
               // the last block was 10:00:00 and this one also reads 10:00:00, it is used and
               // logged as 10:00:01.
               if (ts.TotalSeconds <= 0)
               {
                  _lastInterval = 1;
                  eventDateTime = eventDateTime.AddSeconds(1);
               }
               else if (ts.TotalSeconds != _lastInterval) _lastInterval = ts.TotalSeconds;

               _lastdate = eventDateTime;

               // The loop stops at the block's last line index. A block with 19 lines ends at
               // Losses, so Excess Air is not set and Eta is not logged. Indexes with no case,
               // such as Date and Time, fall through the switch.
               for (LORROTEC1400Fields i = LORROTEC1400Fields.Fuel; i <= (LORROTEC1400Fields)streamFields.GetUpperBound(0); i++)
               {
                  switch (i)
                  {
                     // Fuel and Units are passed on as trimmed text. Every other handled field
                     // goes through ConvertField.
                     case LORROTEC1400Fields.Fuel:
                        field = streamFields[ofuel].Trim();
                        sb.Append(field + _TAB);
                        _varFuel.SetVarValue(field);
                        break;
                     case LORROTEC1400Fields.Units:
                        field = streamFields[ounits].Trim();
                        sb.Append(field + _TAB);
                        _varUnits.SetVarValue(field);
                        break;
                     case LORROTEC1400Fields.NOx:
                        field = streamFields[onox].Trim();
                        sb.Append(field + _TAB);
                        _varNox.SetVarValue(ConvertField(field));
                        break;
                     case LORROTEC1400Fields.RoomTemperature:
                        field = streamFields[oroomTemp].Trim();
                        sb.Append(field + _TAB);
                        _varRoomTemp.SetVarValue(ConvertField(field));
                        break;
                     case LORROTEC1400Fields.O2:
                        field = streamFields[oo2].Trim();
                        sb.Append(field + _TAB);
                        _varO2.SetVarValue(ConvertField(field));
                        break;
                     case LORROTEC1400Fields.CO:
                        field = streamFields[oco].Trim();
                        sb.Append(field + _TAB);
                        _varCO.SetVarValue(ConvertField(field));
                        break;
                     case LORROTEC1400Fields.NO:
                        field = streamFields[ono].Trim();
                        sb.Append(field + _TAB);
                        _varNO.SetVarValue(ConvertField(field));
                        break;
                     case LORROTEC1400Fields.Draft:
                        field = streamFields[odraft].Trim();
                        sb.Append(field + _TAB);
                        _varDraft.SetVarValue(ConvertField(field));
                        break;
                     case LORROTEC1400Fields.GasTemperature:
                        field = streamFields[ogasTemp].Trim();
                        sb.Append(field + _TAB);
                        _varGasTemp.SetVarValue(ConvertField(field));
                        break;
                     case LORROTEC1400Fields.CO2:
                        field = streamFields[oco2].Trim();
                        sb.Append(field + _TAB);
                        _varCO2.SetVarValue(ConvertField(field));
                        break;
                     // Losses is reached before ExcessAir, because the loop follows enum order.
                     // That is why losses already holds Eta when the Excess Air case appends it.
                     case LORROTEC1400Fields.Losses:
                        field = streamFields[olosses].Trim();
                        sb.Append(field + _TAB);
                        losses = ConvertField(field);
                        _varLosses.SetVarValue(losses);
                        // Eta is derived from Losses rather than read: losses 7.5 gives Eta 92.5,
                        // and zero or negative losses give Eta 0. Its value is written into the
                        // log line right after Excess Air, as the header lists it.
                        losses = losses > 0 ? 100 - losses : 0;
                        _varEta.SetVarValue(losses);
                        break;
                     case LORROTEC1400Fields.ExcessAir:
                        field = streamFields[oexcessAir].Trim();
                        sb.Append(field + _TAB);
                        sb.Append(losses.ToString() + _TAB);
                        _varExcessAir.SetVarValue(ConvertField(field));
                        break;
                  }
               }

               // Each row starts with the adjusted event time, formatted in the current culture.
               // Trim removes the trailing tab left by the last field.
               if (_sw != null)
                  _sw.WriteLine(eventDateTime.ToString() + _TAB + sb.ToString().Trim());
            }

            /// <summary>
            /// A decimal comma becomes a point before parsing with the invariant culture, so "1,5"
            /// gives 1.5. Text that is not a number throws, which stops CreateBlock at that field.
            /// </summary>
            double ConvertField(string fld)
            {
               return Convert.ToDouble(fld.Trim().Replace(",", "."), System.Globalization.CultureInfo.InvariantCulture);
            }

            /// <summary>
            /// Looks up each handle by its ID from the variable collection passed to the
            /// constructor, then sets the flag so this runs only once.
            /// </summary>
            private void InitVars()
            {
               _varFuel = _vars.get_ItemFromID((short)DevicesLORROTEC.VARS_LORROTEC.VAR_FUEL); //2
               _varUnits = _vars.get_ItemFromID((short)DevicesLORROTEC.VARS_LORROTEC.VAR_UNITS); //3
               _varNox = _vars.get_ItemFromID((short)DevicesLORROTEC.VARS_LORROTEC.VAR_NOx); //4
               _varRoomTemp = _vars.get_ItemFromID((short)DevicesLORROTEC.VARS_LORROTEC.VAR_ROOM_TEMPERATURE); //5
               _varO2 = _vars.get_ItemFromID((short)DevicesLORROTEC.VARS_LORROTEC.VAR_O2); //6
               _varCO = _vars.get_ItemFromID((short)DevicesLORROTEC.VARS_LORROTEC.VAR_CO); //8
               _varNO = _vars.get_ItemFromID((short)DevicesLORROTEC.VARS_LORROTEC.VAR_NO); //11
               _varDraft = _vars.get_ItemFromID((short)DevicesLORROTEC.VARS_LORROTEC.VAR_DRAFT); //12
               _varGasTemp = _vars.get_ItemFromID((short)DevicesLORROTEC.VARS_LORROTEC.VAR_GAS_TEMPERATURE); //13
               _varCO2 = _vars.get_ItemFromID((short)DevicesLORROTEC.VARS_LORROTEC.VAR_CO2); //14
               _varLosses = _vars.get_ItemFromID((short)DevicesLORROTEC.VARS_LORROTEC.VAR_LOSSES); //15
               _varExcessAir = _vars.get_ItemFromID((short)DevicesLORROTEC.VARS_LORROTEC.VAR_EXCESS_AIR); //16
               _varEta = _vars.get_ItemFromID((short)DevicesLORROTEC.VARS_LORROTEC.VAR_EFFICIENCY); //17

               _initVars = true;
            }
            #endregion

            #region **************** IDisposable *****************************

            bool _disposed;

            public void Dispose()
            {
               // Dispose of unmanaged resources.
               Dispose(true);

               // This object will be cleaned up by the Dispose method.
               // Therefore, you should call GC.SupressFinalize to
               // take this object off the finalization queue 
               // and prevent finalization code for this object
               // from executing a second time.
               GC.SuppressFinalize(this);
            }

            /// <summary>
            /// With disposing true, it closes the writer and ignores any error from Close. In both
            /// paths it marks the object disposed, so a later call does nothing.
            /// </summary>
            protected virtual void Dispose(bool disposing)
            {
               // Don't dispose of the same resource more than once.
               if (!_disposed)
               {
                  // The calling code explicitly releases resources, so
                  // release both unmanaged and managed resources.
                  if (disposing)
                  {
                     try
                     {
                        if (_sw != null) _sw.Close();
                     }
                     catch { }
                     finally
                     {
                        // These are used in a method that can be called multiple times.
                        _sw = null;
                        // With the lock dropped, calling AppendData1400 or setting ExportFileName
                        // after disposal throws on the null lock.
                        _oLock = null;
                     }
                  }
               }
               _disposed = true;
            }

            // Destructor for the class, which Dispose() calls.
            ~LORROTEC1400Parser()
            {
               // This path only marks the object disposed. The writer is closed only through an
               // explicit Dispose.
               Dispose(false);
            }
            #endregion
        }
    }
