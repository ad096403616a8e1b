/*
 * Measures elapsed time with the Windows high-resolution performance counter, turning counter
 * ticks into seconds by dividing by the counter frequency. Start records one tick count and Stop
 * records another, then adds that span to a running total. Duration gives the last Start-to-Stop
 * interval, while RecordedDuration gives the sum of all intervals, and setting RecordedDuration
 * replaces that total.
 */
using System.Runtime.InteropServices;

namespace LorleDor.Diagnostics
{
    internal class HighResTimer
    {

    private long startTime, stopTime;
    private long freq;

    [DllImport("Kernel32.dll")]
    private static extern bool QueryPerformanceCounter(out long lpPerformanceCount);
    [DllImport("Kernel32.dll")]
    private static extern bool QueryPerformanceFrequency(out long lpFrequency);

    // Constructor
    public HighResTimer()
    {
      startTime = 0;
      stopTime  = 0;
      freq=0;
      if(QueryPerformanceFrequency(out freq) == false)
      {
        // high-performance counter not supported
        throw new System.ComponentModel.Win32Exception();
      }
    }

    // Start the timer
    public long Start()
    {
      QueryPerformanceCounter(out startTime);
      return startTime;
    }

    // Stop the timer
    public long Stop()
    {
      QueryPerformanceCounter(out stopTime);
      // The total grows across calls; e.g. two half-second runs at a frequency of 10,000,000 add
      // 5,000,000 ticks each, so RecordedDuration then reads 1.0.
      recordedTicks += (stopTime - startTime);
      return stopTime;
    }

    // Returns the duration of the timer (in seconds)
    public double Duration
    {
      get 
      {
        return (double)(stopTime-startTime)/(double)freq;
        
      }
    }

    private long recordedTicks = 0;
    
    public double RecordedDuration
    {
        get
        {
            return (double)recordedTicks / (double)freq;
        }
        set
        {
            recordedTicks = (long)(value * freq);
        }
    }


    public long Frequency
    {
      get
      {
        
        QueryPerformanceFrequency(out freq);
        
        return freq;
      }
    }
  
    }
}
