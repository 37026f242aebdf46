<html>
<head><title>Sign History {focus_symbol}</title></head>
<body>
<h1>Sign History: {focus_symbol}</h1>
<p>The signs posted on the symbol, newest first.</p>
<table>
{sign_history}</table>
</body>
</html>
