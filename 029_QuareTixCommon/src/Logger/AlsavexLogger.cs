using System;
using log4net;
using log4net.Config;

namespace QuareTix.Common.Logger
{
    /// <summary>The program's logger.</summary>
    public interface IAlsavexLogger
    {
        void Error(string message, Exception exception);
    }

    /// <summary>Sets up logging (log4net) and hands out loggers.</summary>
    public static class AlsavexLoggingConfiguration
    {
        private static readonly object Sync = new object();
        private static bool _configured;

        /// <summary>
        /// Reads the log4net section of the application's configuration file; without one, log
        /// lines go to the console. Later calls do nothing.
        /// </summary>
        public static void Configure()
        {
            lock (Sync)
            {
                if (_configured)
                {
                    return;
                }
                XmlConfigurator.Configure();
                if (!LogManager.GetRepository().Configured)
                {
                    BasicConfigurator.Configure();
                }
                _configured = true;
            }
        }

        /// <summary>Logger named after T.</summary>
        public static IAlsavexLogger GetLogger<T>()
        {
            return new Log4NetLogger(LogManager.GetLogger(typeof(T)));
        }

        private sealed class Log4NetLogger : IAlsavexLogger
        {
            private readonly ILog _log;

            public Log4NetLogger(ILog log)
            {
                _log = log;
            }

            public void Error(string message, Exception exception)
            {
                _log.Error(message, exception);
            }
        }
    }
}
