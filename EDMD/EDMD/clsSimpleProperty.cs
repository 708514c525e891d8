namespace EDMD
{
}
