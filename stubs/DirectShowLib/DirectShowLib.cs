namespace DirectShowLib { public class FilterGraph { } }
