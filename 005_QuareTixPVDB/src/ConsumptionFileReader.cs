/*
 * Reads a text file of consumption values, one number per line, into a list scaled by a unit
 * factor. ReadContent first checks that the file can be opened and then parses the lines. While
 * parsing, it skips one day's block of values when the year length is not 365 days. Finally it
 * checks the count against a 365-day year at the given interval. Problems are added to ErrorList
 * instead of being thrown.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using QuareTix.PV.DB.Properties;
using System.Globalization;
using System.Collections;

namespace QuareTix.PV.DB
{
  public class ConsumptionFileReader
  {
    #region private fields
    /// <summary>
    /// Minutes between two values. Both entry counts divide by it, so zero would throw.
    /// </summary>
    private int _timeInterval;
    private string _fileName;
    private double _unitFactor;
    /// <summary>
    /// Any value other than 365 makes the reader skip the leap-day values.
    /// </summary>
    private int _noOfDays;
    #endregion

        #region public fields
    public List<string> ErrorList;
    public List<double> MonthlyAverageValues; 
#endregion

    #region Public Properties
    public double MaxValue { get; set; }
    public string NumberFormat { get; set; }
    #endregion

    #region CTOR
    public ConsumptionFileReader(string fileName, int timeInterval, double unitFactor, int noOfDays)
    {
      ErrorList = new List<string>();
      MonthlyAverageValues = new List<double>();
      
      _unitFactor = unitFactor;
      _fileName = fileName;
      _unitFactor = unitFactor;
      _noOfDays = noOfDays;
      _timeInterval = timeInterval;
      
      // Any value other than "en-US" parses with the current culture's number format.
      NumberFormat = "local";
    }

    /// <summary>
    /// Defaults to a unit factor of 1.0 and a 365-day year.
    /// </summary>
    public ConsumptionFileReader(string fileName, int timeInterval)
      : this (fileName,timeInterval,1.0,365)
    {
    }
    #endregion
        #region private functions
    /// <summary>
    /// Check readability of data file.
    /// </summary>
    private bool CheckReadabilityOfDataFile()
    {
      try
      {
        // Opening for read throws if the file is missing, locked or not permitted, and the catch
        // below turns that into false.
        using (FileStream stream = new FileStream(_fileName , FileMode.Open, FileAccess.Read))
        {
          return stream.CanRead;
        }
      }
      catch (Exception)
      {
        return false;
      }
    }
  
    /// <summary>
    /// Checks if we can open the file.
    /// </summary>
    private bool FileReadable()
    {
      bool bRetVal = CheckReadabilityOfDataFile();
      if (!bRetVal)
      {
        ErrorList.Add(String.Format(Resource.RS_KeinLeseberechtigungDerDate ,_fileName));
      }
      return bRetVal;
    }

    /// <summary>
    /// Calculates expected no of entries
    /// </summary>
    private int GetNoOfEntriesExpected()
    {
      return (_noOfDays * 24 * 60) / _timeInterval ;
    }

    /// <summary>
    /// Calculates no of entries for a whole year
    /// </summary>
    private int GetDayEntryCount()
    {
      // Minutes in 365 days divided by the interval; 15 minutes gives 35040 values. Leap-day
      // values are skipped while parsing, so a leap-year file is checked against the same count.
      return 525600 / _timeInterval; 
    }
   #endregion

    public IEnumerable<double> ReadContent()
    {
      // Reads consumption data.
      if (!FileReadable())
      {
        return new List<double>();
      }

      IEnumerable<double> consumptionValues = ReadConsumptionValues();

      // The count is only checked when parsing raised no error, so a conversion error is not
      // followed by a second count error.
      if (ErrorList.Count == 0)
      {
          // Checks number of read records.
        if (consumptionValues.Count() != GetDayEntryCount())
        {
          ErrorList.Add(String.Format(Resource.RSt_AnzahlDatensaetzeFalsch, GetNoOfEntriesExpected(), consumptionValues.Count()));
        }
      }

      return consumptionValues;
    }
 
    /// <summary>
    /// Checks for leap year, in which the day 29.2. remains unnoticed.
    /// </summary>
    private bool IgnoreMetervalueOfLeapYear (int meterValueIndex)
    {
      if (_noOfDays.Equals(365))
      {
          return false;
      }

      // With 1440 minutes per day, 84960 and 86400 mark the start and end of day 60, which is
      // 29.2. in a leap year. At 15 minutes this skips indices 5664 to 5759, i.e. 96 values.
      return  meterValueIndex >= (84960 / _timeInterval)
              && meterValueIndex < (86400 / _timeInterval);
    }

    /// <summary>
    /// Reads consumption values from file.
    /// </summary>
    private IEnumerable<double> ReadConsumptionValues()
    {
      List<double> retVal = new List<double>();
      string[] wholeFile = File.ReadAllLines(_fileName);
      double consumtionValue = 0.0;
      NumberFormatInfo provider = CultureInfo.CurrentCulture.NumberFormat;

      if (NumberFormat.Equals("en-US"))
      {
        provider = CultureInfo.InvariantCulture.NumberFormat;
      }
      // Reads and converts the data.
      for (int i = 0; i < wholeFile.Count(); ++i)
      {
        //  Ignores registers for 29.2.
        if (IgnoreMetervalueOfLeapYear(i))
        {
          continue;
        }
        
        // NumberStyles.Any accepts signs, thousands separators, exponents and currency symbols of
        // the chosen format.
        if (Double.TryParse(wholeFile[i], System.Globalization.NumberStyles.Any, provider , out consumtionValue))
        {
          retVal.Add(consumtionValue * _unitFactor);
        }
        else
        {
          // Parsing stops at the first bad line. The error reports its 1-based line number, and
          // the values read so far are still returned.
          ErrorList.Add(String.Format(Resource.RS_KonvertierungsfehlerInDatensat, i + 1));
            break;
          }
        }
      return retVal;
    }
 }
}
