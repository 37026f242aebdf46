<html>
<head><title>Sign History {symbol}</title></head>
<body>
<h1>Sign History: {symbol}</h1>
<p>The signs posted on the symbol, newest first.</p>
<table>
{sign_history}</table>
</body>
</html>
