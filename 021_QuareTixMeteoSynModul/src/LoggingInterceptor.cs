/*
 * Wraps each intercepted call with logging. A text of the target type, method and arguments is
 * logged at Debug and raised as a Notice domain event, and after the call its return value is
 * reported the same way. Exceptions are reported as a Notice, logged as errors and rethrown.
 */
using System;
using System.Resources;
using Castle.Core.Interceptor;
using Castle.MicroKernel;
using log4net;
using System.Text;
using QuareTix.MeteoSynModul;

public class LoggingInterceptor : IInterceptor
{
    #region IInterceptor Members
    public void Intercept(IInvocation invocation)
    {
        ILog log = LogManager.GetLogger(invocation.TargetType);
        StringBuilder sb = null;
        try
        {
            // Example: a call Foo("a") on type N.T, where Foo takes a string and returns Int32,
            // gives "N.T.Int32 Foo(System.String)(a)", because Append uses the MethodInfo's
            // ToString.
            sb = new StringBuilder(invocation.TargetType.FullName)
             .Append(".").Append(invocation.Method)
             .Append("(");
            for (int i = 0; i < invocation.Arguments.Length; i++)
            {
                if (i > 0) sb.Append(", ");
                sb.Append(invocation.Arguments[i]);
            }
            sb.Append(")");
            log.Debug(sb);
            var msg1 = new Notice();
            msg1.Message = sb.ToString();
            DomainEvents.Raise<Notice>(msg1);
            invocation.Proceed();
            var msg2 = new Notice();
            msg2.Message =  "Result of " + sb + " is: " + invocation.ReturnValue;
            DomainEvents.Raise<Notice>(msg2);
            log.Debug("Result of " + sb + " is: " + invocation.ReturnValue);
        }
        catch (Exception e)
        {
            var msg1 = new Notice();
            msg1.Message = e.Message;
            DomainEvents.Raise<Notice>(msg1);
            log.Error(e);
            // Rethrowing with throw keeps the original stack trace.
            throw;
        }
       
    }
    #endregion


}
