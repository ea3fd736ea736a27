/*
 * Lists the reasons a user login can fail; Unknown is value 0, so it is the default when none is
 * set.
 */
namespace PortalServiceModel.Classes.Exceptions
{
    public enum UserLoginException
    {
        Unknown,
        ExpiredPassword,
        InvalidCredentials,
        FirstLogin,
        MFANotInformed,
        MFAExpired,
        MFANotValid,
        ReCaptchaTokenMissing,
        ReCaptchaTokenInvalid,
        ReCaptchaValidationFailed
    }
}
