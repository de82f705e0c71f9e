namespace Un4seen.Bass { public class Bass { } }
