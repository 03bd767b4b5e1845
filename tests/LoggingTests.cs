/*
 * Tests of the logging layer. ElmahLoggingService must write to the file of the configured Elmah
 * module, and MultiLoggingService must pass each call to every wrapped logger in list order.
 * LoggingAddressValidator must return the wrapped validator's result while appending a CSV line
 * for it to a file named by the current year and month. Recorder records only Warn and generic
 * Info calls into a shared list, so the order across loggers can be checked.
 */
using System;
using System.Collections.Generic;
using System.IO;
using CYNONOR.AddressValidation.Base;
using CYNONOR.AddressValidation.Logging;
using CYNONOR.Logging;
using CYNONOR.Logging.Elmah;
using Xunit;

namespace Geography.Tests
{
    public class LoggingTests
    {
        [Fact]
        public void ElmahLoggingService_writes_the_error_through_the_configured_module()
        {
            // A new Guid in the message lets the assertion find this test's entry in a file that
            // other runs also write to.
            var marker = "elmah-" + Guid.NewGuid();
            ILoggingService log = new ElmahLoggingService(new ElmahErrorSignaler());

            log.Error("failed", new InvalidOperationException(marker));
            // A value logged through Info<int> is expected in the file as a System.Exception whose
            // message is that value.
            log.Info<int>(42);

            var text = File.ReadAllText(Elmah.ErrorLogModule.LogPath);
            Assert.Contains("System.InvalidOperationException: " + marker, text);
            Assert.Contains("System.Exception: 42", text);
        }

        [Fact]
        public void MultiLoggingService_forwards_to_every_logger_in_order()
        {
            var calls = new List<string>();
            var log = new MultiLoggingService(new ILoggingService[] { new Recorder("a", calls), new Recorder("b", calls) });

            log.Warn("w");
            log.Info<int>(7);

            // Each call reaches a and then b before the next call starts, so the entries are
            // grouped by call, not by logger.
            Assert.Equal(new[] { "a:w", "b:w", "a:7", "b:7" }, calls);
        }

        [Fact]
        public void LoggingAddressValidator_appends_a_line_per_result_to_the_monthly_log()
        {
            var street = "1 Log St " + Guid.NewGuid();
            var result = new AddressProcessResult { ResultProvider = ResultProvider.Melissa, ResultType = ResultType.AddressValidation, IsValid = true };
            result.Address.StreetAddress = street;
            result.Address.IsValid = true;
            using (var validator = new LoggingAddressValidator(new FixedValidator(result)))
            {
                Assert.Same(result, validator.Validate(result.Address));
            }

            // The name is built from DateTime.Now in yyyyMM form, which matches the monthly file
            // the validator appends to.
            var file = Path.Combine("/tmp/geography-tests/Logs", $"AddressValidationLog_{DateTime.Now:yyyyMM}.csv");
            var lines = File.ReadAllLines(file);
            Assert.StartsWith("ResultProvider,ResultType,", lines[0]);
            // The first line is the header. This test's row is found by its leading provider and
            // type numbers, the quoted unique street and a True column.
            Assert.Contains(lines, l => l.StartsWith("3,1,") && l.Contains($"\"{street}\"") && l.Contains(",True,"));
        }

        class Recorder : ILoggingService
        {
            readonly string _name; readonly List<string> _calls;
            public Recorder(string name, List<string> calls) { _name = name; _calls = calls; }
            public void Debug(string Message) { } public void Debug(string Message, Exception Exception) { }
            public void Info(string Message) { } public void Info(string Message, Exception Exception) { }
            /// <summary>
            /// Only Info&lt;T&gt; and Warn(string) record "name:value"; every other method does
            /// nothing.
            /// </summary>
            public void Info<T>(T Value) => _calls.Add(_name + ":" + Value);
            public void Warn(string Message) => _calls.Add(_name + ":" + Message); public void Warn(string Message, Exception Exception) { }
            public void Error(string Message) { } public void Error(string Message, Exception Exception) { }
            public void Fatal(string Message) { } public void Fatal(string Message, Exception Exception) { }
        }
    }
}
